using System;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	// --------------------------------------------------
	/// <summary>
	/// Generated class to wrap the megaclass object type.
	/// </summary>
	[Serializable()]
	public class ReportingTaskReport : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingTaskReport";
		internal const string OBJECT_TYPE = "ReportingTaskReport";
		internal const bool OBJECTGROUP_SSO = false; 
		
		// property names
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGTASK = "IDReportingTask";
		internal const string MEMBER_IDCOMBREPORT = "IDCombReport";

		// property values
		private Guid m_ID;
		private Guid m_IDReportingTask;
		private Guid m_IDCombReport;

		// Property Accessors
		/// <summary>
		///	Name of the property representing a dependent member of ReportingTaskReport - ID
		///	Megaclass object type unique id
		/// </summary>
		public static string Property_ID
		{
			get{ return MEMBER_ID; }
		}

		/// <summary>
		///	Name of the property representing a dependent member of ReportingTaskReport - IDReportingTask
		///	ID of the task on the report tasklist
		/// </summary>
		public static string Property_IDReportingTask
		{
			get{ return MEMBER_IDREPORTINGTASK; }
		}

		/// <summary>
		///	Name of the property representing a dependent member of ReportingTaskReport - IDCombReport
		///	Combined report of the task
		/// </summary>
		public static string Property_IDCombReport
		{
			get{ return MEMBER_IDCOMBREPORT; }
		}

		// collections
		private ReportingTaskPOVs	m_ReportingTaskPOVs;
		private ReportingTaskListviews	m_ReportingTaskListviews;

		// DataMembers
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection() 
			{ 
				MEMBER_ID, 
				MEMBER_IDREPORTINGTASK, 
				MEMBER_IDCOMBREPORT
			};
		}

		// Constructor
		/// <summary>
		/// Generated internal constructor for class.
		/// </summary>
		/// <param name="Parent">Parent for this object</param>
		/// <param name="ReadOnly">Read only access</param>
		protected internal ReportingTaskReport(DataCollectionBase Parent, bool ReadOnly): base (Parent, ReadOnly)
		{} // ReportingTaskReport


		// *******************************************
		// General methods 

		// --------------------------------------------------
		/// <summary>
		/// Returns the unuque id of the object.
		/// </summary>
		/// <returns></returns>
		public override System.Guid Identification()
		{
			return m_ID;
		}

		// --------------------------------------------------
		///<summary>Sets the identification of the object.</summary>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the Identification column for this object.
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return ReportingTaskReport.MEMBER_ID;
		}

		// --------------------------------------------------
		/// <summary>
		/// determines whether the member is in SSO security 
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return ReportingTaskReport.OBJECTGROUP_SSO;
		}
		
		// --------------------------------------------------
		/// <summary>
		/// determines whether the parent of this collection could be another type than it's parent
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the object's name.
		/// </summary>
		/// <returns></returns>
		public override string IdentificationName()
		{
			// Links are addressed by id only, so name lookups always see an empty string.
			return string.Empty; // ID based usage, does not have name by default
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the object's type.
		/// </summary>
		/// <returns>The string representing the type of megaclass object type.</returns>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the object's static name.
		/// </summary>
		/// <returns>The string representing the type of megaclass object type.</returns>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		// --------------------------------------------------
		/// <summary>
		/// Refreshes all collections for this object.
		/// </summary>
		protected override void RefreshCollections()
		{
			// A link whose id is empty has no stored children, so there is nothing to reload.
			if (ID == System.Guid.Empty) return; // nothing to do, new megaclass object type
			if (m_ReportingTaskPOVs != null) m_ReportingTaskPOVs.ForceRefresh();
			if (m_ReportingTaskListviews != null) m_ReportingTaskListviews.ForceRefresh();

		} // RefreshCollections()

		// --------------------------------------------------
		/// <summary>
		/// Since there is no unique member along the clsuter it should pass through.
		/// </summary>
		/// <returns></returns>
		protected override bool MakeNameUnique()
		{
			return false;
		} // MakeNameUnique()


		// --------------------------------------------------
		/// <summary>
		/// Clears the member variables of the object.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			// The own id is left to the base Clear; only the two foreign-key ids are reset to
			// empty.
			m_IDReportingTask = System.Guid.Empty;
			m_IDCombReport = System.Guid.Empty;
			m_ReportingTaskPOVs = null;
			m_ReportingTaskListviews = null;
		}

		// --------------------------------------------------
		/// <summary>
		/// Determines whether member collections should be loaded on demand.
		/// </summary>
		/// <returns></returns>
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		// --------------------------------------------------
		/// <summary>
		/// Refresh the megaclass object type member variables from the supplied DataRow.
		/// </summary>
		/// <param name="dr"></param>
		internal override void RefreshMember(DataRow dr)
		{
			// Every id column goes through DWConvertion.ToGuid; how it handles DBNull is decided
			// by that helper.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDReportingTask = DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGTASK].ToString());
			m_IDCombReport = DWConvertion.ToGuid(dr[MEMBER_IDCOMBREPORT].ToString());
		} // RefreshMember

		// --------------------------------------------------
		/// <summary>
		/// Sets values of member variables to the supplied DataRow.
		/// </summary>
		/// <param name="dt">DataTable</param>
		/// <param name="arr">the object array that will be supplied to the dt.Rows.Add method.</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGTASK)] = m_IDReportingTask;
			arr[dt.Columns.IndexOf(MEMBER_IDCOMBREPORT)] = m_IDCombReport;
		} // UpdateMember

		// --------------------------------------------------
		/// <summary>
		/// Method being called once the megaclass object type has been succesfully updated, inserted or deleted.
		/// </summary>
		protected override void UpdateMemberFinished()
		{}
		
		// --------------------------------------------------
		/// <summary>
		/// Used when loading the member's collection on demand.
		/// </summary>
		/// <param name="dr"></param>
		/// <param name="refresh"></param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid) 
			{
				return;
			}			
		} // LoadLazy

		// --------------------------------------------------
		/// <summary>
		/// Used when unloading the object's unchanged lazily loaded properties (collections) as a step in releasing collection memory in a collection cache.
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			if (recursive) 
			{
				if (m_ReportingTaskPOVs != null) m_ReportingTaskPOVs.UnloadLazyProperties(recursive);
				if (m_ReportingTaskListviews != null) m_ReportingTaskListviews.UnloadLazyProperties(recursive);
			}
		}

		// --------------------------------------------------
		/// <summary>
		/// The method updates the object and all its children.
		/// </summary>
		/// <param name="recursive">Whether to invoke the UpdateChilds for all children recursively</param>
		/// <param name="throwException">throws exception on failure when set</param>
		/// <returns></returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid) 
			{
				// The link row is written only when it is checked out or new; the children are
				// still visited afterwards.
				if (IsCheckedout || IsNew)
				{
					// A failed update stops the walk before any child collection is saved.
					if (!Update(throwException))
						return false; // disappeared
				}
				// POVs are saved before listviews, and the first child failure ends the update
				// with false.
				if (recursive && m_ReportingTaskPOVs != null && !m_ReportingTaskPOVs.UpdateChilds(recursive, throwException)) return false;
				if (recursive && m_ReportingTaskListviews != null && !m_ReportingTaskListviews.UpdateChilds(recursive, throwException)) return false;
			}
			return true;
		}

				
		// Properties
		/// <summary>
		/// Megaclass object type unique id. Access is read only.
		/// </summary>
		public Guid ID
		{
			get 
			{ 
				return m_ID; 
			}
		} // ID

		// --------------------------------------------------
		/// <summary>
		/// Gets the parent object of this object
		/// </summary>
		public ReportingTaskReports Parent
		{
			get 
			{ 
				OnAccess();
				return (ReportingTaskReports)m_Parent; 
			}
		} // Parent

		// --------------------------------------------------
		/// <summary>
		/// Gets the History collection for this object.
		/// </summary>
		public ReportingTaskReportHistories History
		{
			get 
			{ 
				return Root().Factory.CreateReportingTaskReportHistories(Root(), this);
			}
		} // History

		// --------------------------------------------------
		/// <summary>
		/// ID of the task on the report tasklist
		/// </summary>
		public Guid ProjectTaskID
		{
			get 
			{ 
				return m_IDReportingTask; 
			}
			// This setter skips CanChange and SetChanged, so the new value is not tracked as a
			// change.
			internal set
			{
				// for internal use only in raterules
				m_IDReportingTask = value;
			}
		}
		// --------------------------------------------------
		/// <summary>
		/// Gets or sets ProjectTask.
		/// ID of the task on the report tasklist
		/// </summary>
		public ProjectTask ProjectTask
		{
			get 
			{ 
				// An empty task id throws instead of returning null, so a link that was never
				// assigned cannot be read through this property.
				if (m_IDReportingTask != System.Guid.Empty)
				{
					// The shared cache is checked first, so an object that is already loaded is
					// returned without a query.
					ITreeBase cachedObj = Root().Cache.GetObject(m_IDReportingTask);
					if (cachedObj is ProjectTask) return (ProjectTask)cachedObj;

					// On a cache miss, a parentless collection filtered to the single id is
					// loaded. The indexer then returns null or throws according to
					// IndexerThrowsException.
					ProjectTasks coll = Root().Factory.CreateProjectTasks(null, IsReadOnly);
					coll.Init(WC_PREFIX + "ID" + "='" + m_IDReportingTask.ToString().ToUpper() + "'");
					return coll[m_IDReportingTask];
				}
				else
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ProjectTask");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				if (CanChange(true))
				{
					if (value != null)
					{
						// The task must belong to the same Root as this link; otherwise its id
						// could point outside this repository.
						if (Root() == value.Root()) 
						{
							m_IDReportingTask = value.Identification();
						}
						else 
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						// A null task throws; this setter never clears the link.
						throw new DWCoreEmptyArgumentException("ProjectTask");
					}
					// The object is marked as changed only after a task was assigned.
					SetChanged();
				}
			}
		} // ProjectTask

		// --------------------------------------------------
		/// <summary>
		/// Gets the child collection of type ReportingTaskPOVs.
		/// </summary>
		public ReportingTaskPOVs ReportingTaskPOVs
		{
			get
			{
				if (m_ReportingTaskPOVs == null && Identification() != System.Guid.Empty)
				{
					m_ReportingTaskPOVs = Root().Factory.CreateReportingTaskPOVs(this, IsReadOnly);
					// The collection is filtered by the upper-case link id, and it is loaded from
					// the database only when the link is already stored.
					m_ReportingTaskPOVs.Init(WC_PREFIX + "IDReportingTaskReport='" + Identification().ToString().ToUpper() + "'", !IsNew);
				}
				return m_ReportingTaskPOVs;
			} 
		}
	
		// --------------------------------------------------
		/// <summary>
		/// Gets the child collection of type ReportingTaskListviews.
		/// </summary>
		public ReportingTaskListviews ReportingTaskListviews
		{
			get
			{
				if (m_ReportingTaskListviews == null && Identification() != System.Guid.Empty)
				{
					m_ReportingTaskListviews = Root().Factory.CreateReportingTaskListviews(this, IsReadOnly);
					// Same rule as the POV collection: it stays null while the id is empty and is
					// loaded only when the link is not new.
					m_ReportingTaskListviews.Init(WC_PREFIX + "IDReportingTaskReport='" + Identification().ToString().ToUpper() + "'", !IsNew);
				}
				return m_ReportingTaskListviews;
			} 
		}
		  
	} // ReportingTaskReport

	// --------------------------------------------------

} // namespace AlnoLix.Tree
