/*
 * Represents one editable row linking a reporting task report to a list view by integer ID, with
 * start and stop member names. RefreshMember fills the fields from a DataRow, and the setters
 * change them through CanChange and SetChanged. UpdateMember writes them back into a row array by
 * column name, and DataMembers lists the same five columns. Getters call OnAccess before returning
 * a field, and UpdateWithChildCollections saves only objects that are valid and either new or
 * checked out.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Resource;
using AlnoLix.Logs;
using AlnoLix.Tools;
using AlnoLix.Tree;
using Torvodex.Common.Tools;

namespace AlnoLix.Tree
{
	public class ReportingTaskListview : DataObjectBase
	{
		//~class ConstantsbBegin~\\
		internal const string CLASSNAME = "ReportingTaskListview";
		internal const string OBJECT_TYPE = "ReportingTaskListview";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGTASKREPORT = "IDReportingTaskReport";
		internal const string MEMBER_IDLISTVIEW = "IDListview";
		internal const string MEMBER_STARTUNIQUEMEMBERNAME = "StartUniqueMemberName";
		internal const string MEMBER_STOPUNIQUEMEMBERNAME = "StopUniqueMemberName";
		
		public static string Property_ID { get { return ReportingTaskListview.MEMBER_ID; } }
		public static string Property_IDReportingTaskReport { get { return ReportingTaskListview.MEMBER_IDREPORTINGTASKREPORT; } }
		public static string Property_IDListview { get { return ReportingTaskListview.MEMBER_IDLISTVIEW; } }
		public static string Property_StartUniqueMemberName { get { return ReportingTaskListview.MEMBER_STARTUNIQUEMEMBERNAME; } }
		public static string Property_StopUniqueMemberName { get { return ReportingTaskListview.MEMBER_STOPUNIQUEMEMBERNAME; } }
		//~class ConstantsbEnd~\\

		internal override StringCollection DataMembers()
		{
			// Column order here matches the fields RefreshMember reads and UpdateMember writes, so
			// a new column needs an entry in all three places.
			StringCollection sc = new StringCollection();
			sc.Add(MEMBER_ID);
			sc.Add(MEMBER_IDREPORTINGTASKREPORT);
			sc.Add(MEMBER_IDLISTVIEW);
			sc.Add(MEMBER_STARTUNIQUEMEMBERNAME);
			sc.Add(MEMBER_STOPUNIQUEMEMBERNAME);
			return sc;
		}
		//~member variables~\\
		private System.Guid m_ID;
		private System.Guid m_IDReportingTaskReport;
		private int m_IDListview;
		/// <summary>
		/// Starts as an empty string, matching the value Clear restores, while the stop name
		/// defaults to null.
		/// </summary>
		private string m_StartUniqueMemberName = string.Empty;
		private string m_StopUniqueMemberName;

		protected internal ReportingTaskListview(DataCollectionBase Parent, bool ReadOnly): base(Parent , ReadOnly)
		{}
		//~Supports~\\
		public override Guid Identification()
		{
			return m_ID;
		}
		internal override void Identification(Guid ID)
		{
			this.m_ID = ID;
		}
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		public override string IdentificationName()
		{
			return string.Empty;
		}
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		public static string ObjectName()
		{
			return CLASSNAME;
		}
		protected override void RefreshCollections()
		{
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// Resets the data fields to the same defaults the field initializers give and leaves m_ID
		/// untouched here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDReportingTaskReport = System.Guid.Empty;
			m_IDListview = 0;
			m_StartUniqueMemberName = String.Empty;
			m_StopUniqueMemberName = null;
		}

		/// <summary>
		/// Returns false, and LoadLazy also loads nothing, so all five fields come from
		/// RefreshMember at once.
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// ID columns go through ToString before Guid conversion, and IDListview goes through
		/// Convert.ToInt32. StartUniqueMemberName is cast without a DBNull check, so a DBNull there
		/// throws InvalidCastException, whereas a DBNull stop name becomes null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr[ReportingTaskListview.MEMBER_ID].ToString());
			this.m_IDReportingTaskReport = DWConvertion.ToGuid(dr[ReportingTaskListview.MEMBER_IDREPORTINGTASKREPORT].ToString());
			this.m_IDListview = Convert.ToInt32(dr[ReportingTaskListview.MEMBER_IDLISTVIEW]);
			this.m_StartUniqueMemberName = (string)dr[ReportingTaskListview.MEMBER_STARTUNIQUEMEMBERNAME];
			if (!(dr[ReportingTaskListview.MEMBER_STOPUNIQUEMEMBERNAME] is System.DBNull))
			{
				this.m_StopUniqueMemberName = (string)dr[ReportingTaskListview.MEMBER_STOPUNIQUEMEMBERNAME];
			}
			else
			{
				this.m_StopUniqueMemberName = null;
			}
		}

		/// <summary>
		/// Each value lands at the index of its column name. IndexOf returns -1 for a missing
		/// column, so the table has to contain all five columns or the assignment throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(ReportingTaskListview.MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(ReportingTaskListview.MEMBER_IDREPORTINGTASKREPORT)] = this.m_IDReportingTaskReport;
			arr[dt.Columns.IndexOf(ReportingTaskListview.MEMBER_IDLISTVIEW)] = this.m_IDListview;
			arr[dt.Columns.IndexOf(ReportingTaskListview.MEMBER_STARTUNIQUEMEMBERNAME)] = this.m_StartUniqueMemberName;
			arr[dt.Columns.IndexOf(ReportingTaskListview.MEMBER_STOPUNIQUEMEMBERNAME)] = this.m_StopUniqueMemberName;
		}	
		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!this.IsValid)
			{
				return;
			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Returns false only when Update fails. Invalid objects, and objects that are neither new
		/// nor checked out, count as success without any write.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive , bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}		
		//~Properties~\\
		#region property ID
		public System.Guid ID
		{
            get 
			{ 
				return this.m_ID; 
            }
		}
		#endregion		
		#region property Parent
		public ReportingTaskListviews Parent
        {
            get 
			{
                OnAccess();
				return (ReportingTaskListviews)m_Parent; 
			}
        }
		#endregion
		#region property History
		public ReportingTaskListviewHistories History
		{
			get
			{
				// Builds a new history collection through the factory on every read, so repeated
				// reads each produce a separate collection.
				return this.Root().Factory.CreateReportingTaskListviewHistories(this.Root(), this);
			}
		}
		#endregion

		#region property IDReportingTaskReport
		public System.Guid IDReportingTaskReport
		{
            get 
			{
				OnAccess();
				return this.m_IDReportingTaskReport; 
            }
            set 
			{
				// OnAccess runs before the write only when the root allows it. If CanChange(true)
				// refuses, the field keeps its old value and nothing is marked changed. The other
				// setters follow the same pattern.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					this.m_IDReportingTaskReport = value;
					SetChanged();
				}
			}
        }

        /// <summary>
        /// Resolves the linked report. Guid.Empty yields null. Otherwise the root cache is tried
        /// first; on a miss, a new collection is initialised with a filter on the upper-cased ID
        /// and then indexed by that ID, so a report absent from the store is handled by that
        /// collection's indexer.
        /// </summary>
        public ReportingTaskReport ReportingTaskReport
        {
            get 
			{
                if (this.m_IDReportingTaskReport != System.Guid.Empty)
                {
                    ITreeBase obj = this.Root().Cache.GetObject(this.m_IDReportingTaskReport);
                    if (obj is ReportingTaskReport)
                    {
                        return (ReportingTaskReport)obj;
                    }
                    ReportingTaskReports coll = this.Root().Factory.CreateReportingTaskReports(null, this.IsReadOnly);
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDReportingTaskReport.ToString().ToUpper() + "'");
                    return coll[this.m_IDReportingTaskReport];
                }
                return null;
            }
        }
		#endregion
		
		#region property IDListview
		public int IDListview
		{
            get 
			{ 
				OnAccess();
				return this.m_IDListview; 
            }
            set 
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					this.m_IDListview = value;
					SetChanged();
				}
			}
        }
		#endregion
		
		#region property StartUniqueMemberName
		public string StartUniqueMemberName
		{
            get 
			{ 
				OnAccess();
				return this.m_StartUniqueMemberName; 
            }
            set 
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					this.m_StartUniqueMemberName = value;
					SetChanged();
				}
			}
        }
		#endregion
		
		#region property StopUniqueMemberName
		public string StopUniqueMemberName
		{
            get 
			{ 
				OnAccess();
				return this.m_StopUniqueMemberName; 
            }
            set 
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					this.m_StopUniqueMemberName = value;
					SetChanged();
				}
			}
        }
		#endregion
	}
}
