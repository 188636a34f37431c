/*
 * Data object that ties one reporting report to one reporting script by their Guid IDs, alongside
 * its own ID, stored as three columns. RefreshMember reads those columns from a row, and
 * UpdateMember writes them into an outgoing row array at each column's position, both using the
 * same name constants that DataMembers lists. The ReportingReport and ReportingScript properties
 * resolve the stored IDs from the root's cache first and otherwise by loading a filtered
 * collection; their setters keep only the target's ID, after checking the target shares this
 * object's root. With no child collections and no lazy members, an update commits only this
 * object's own row.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary;
namespace AlnoLix.Tree
{
		public class ReportingReportScript : DataObjectBase
		{
			#region Constants
			internal const string CLASSNAME = "ReportingReportScript";
			internal const string OBJECT_TYPE = "ReportingReportScript";
			/// <summary>
			/// IsSsoMember returns this value.
			/// </summary>
			internal const bool OBJECTGROUP_SSO = false;

			#region MemberConstants
			/// <summary>
			/// These names serve as the row's column names in RefreshMember and UpdateMember and
			/// are exposed through the Property_ getters.
			/// </summary>
			internal const string MEMBER_ID = "ID";
			internal const string MEMBER_IDREPORTINGREPORT = "IDReportingReport";
			internal const string MEMBER_IDREPORTINGSCRIPT = "IDReportingScript";
			#endregion
			#endregion

			#region Shared Properies

			/// <summary>
			/// Return the column-name constants so callers can refer to the columns without
			/// repeating the string literals.
			/// </summary>
			public static string Property_ID
			{
				get { return MEMBER_ID;}
			}
			public static string Property_IDReportingReport
			{
				get { return MEMBER_IDREPORTINGREPORT;}
			}
			public static string Property_IDReportingScript
			{
				get { return MEMBER_IDREPORTINGSCRIPT;}
			}

			#endregion

			#region ITreeBase Members

			/// <summary>
			/// Lists the three mapped columns; a new column has to be added here as well as in
			/// RefreshMember, UpdateMember and Clear.
			/// </summary>
			internal override StringCollection DataMembers()
			{
				return new StringCollection(){MEMBER_ID,MEMBER_IDREPORTINGREPORT,MEMBER_IDREPORTINGSCRIPT};
			}
			#endregion

			#region IDataObjectBase Members
            protected internal ReportingReportScript(DataCollectionBase Parent,bool  ReadOnly):base(Parent,ReadOnly)
            {
            }

			#region ID and Object type
			/// <summary>
			/// Returns the same value as the public ID property.
			/// </summary>
			public override Guid Identification()
			{
				return m_ID;
			}
			internal override void Identification(Guid ID)
			{
				m_ID = ID;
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
			/// <summary>
			/// Static and marked new, so it hides the base ObjectName and can be called without an
			/// instance.
			/// </summary>
			public static new string ObjectName()
			{
				return CLASSNAME;
			}
			#endregion

			#region Refresh Collection
			protected override void RefreshCollections()
			{
			}
			#endregion

			#region MakeNameUnique
			protected override bool MakeNameUnique()
			{
				return false;
			}
			#endregion

			#region Clear
			protected internal override void Clear()
			{
				// Only the two link IDs are reset after the base clear; afterwards the
				// ReportingReport and ReportingScript getters throw EmptyMemberPropertyException
				// until new links are set.
				base.Clear();
                m_IDReportingReport = System.Guid.Empty;
                m_IDReportingScript = System.Guid.Empty;
			}
			#endregion

			#region Lazy Loading
			internal override bool SupportLazyLoading()
			{
				return false;
			}
			#endregion

			#region RefreshMember
			internal override void RefreshMember(DataRow dr)
			{
                // Each column's text is converted with DWConvertion.ToGuid; the row must contain
                // all three columns or the indexer throws.
                m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
                m_IDReportingReport = DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGREPORT].ToString());
                m_IDReportingScript = DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGSCRIPT].ToString());
            }
			#endregion

			#region UpdateMember
			protected override void UpdateMember(DataTable dt, ref object[] arr)
			{
				// Each value is placed at the index of its column in dt, so arr must be laid out
				// in dt's column order; a column missing from dt gives IndexOf -1 and the write
				// throws.
				arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
				arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGREPORT)] = m_IDReportingReport;
				arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGSCRIPT)] = m_IDReportingScript;
			}

			protected override void UpdateMemberFinished()
			{
			}
			#endregion

			#region LoadLazy
			protected override void LoadLazy(DataRow dr, bool refresh)
			{
				// Nothing is loaded lazily here, in line with SupportLazyLoading returning false.
				if (!IsValid) return;
			}
			#endregion

			#region FreeUnchangedLazyProperties
			protected override void FreeUnchangedLazyProperties(bool recursive)
			{
			}
			#endregion

			#region UpdateWithChildCollections
			internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
			{
				// Only a valid object that is checked out or new is written; a failed Update
				// returns false, and every other case returns true.
				if (IsValid)
				{
					// Commit own data
					if (IsCheckedout || IsNew)
					{
						if (!Update(throwException))
							return false;
					}
				}
				return true;
			}
			#endregion

			#region CustomMembers
			#region ID

			/// <summary>
			/// شناسه شیئ
			/// </summary>
			public Guid ID
			{
				get
				{
					return m_ID;
				}
            }
            #endregion
            #region Parent

            /// <summary>
            /// شیئ والد
            /// </summary>
            public ReportingReportScripts Parent
            {
                get
                {
                    // The cast assumes the parent collection is a ReportingReportScripts and
                    // throws if it is another type.
                    OnAccess();
                    return (ReportingReportScripts)m_Parent;
                }
            }



            public ReportingReportScriptHistories History
            {
                get
                {
                    // Calls the factory on every read of the property.
                    return Root().Factory.CreateReportingReportScriptHistories(Root(), this);
                }
            }
            #endregion
            #region ReportingReport

            /// <summary>
            /// شناسه گزارش مربوط به اسکریپت
            /// </summary>
            public Guid ReportingReportID
            {
                get
                {
                    return m_IDReportingReport;
                }
                // The internal setter assigns directly, without the CanChange check or SetChanged
                // that the object-typed setter performs.
                internal set
                {
                    m_IDReportingReport = value;
                }
            }


            /// <summary>
            /// گزارش مربوط به اسکریپت
            /// </summary>
            public ReportingReport ReportingReport
            {
                get
                {
                    // Resolution order: a cached object of the right type, else a load by ID; an
                    // empty ID throws instead of returning null.
                    if (m_IDReportingReport != System.Guid.Empty)
                    {
                        ITreeBase obj = Root().Cache.GetObject(m_IDReportingReport);
                        if (obj is ReportingReport)
                        {
                            return (ReportingReport)obj;
                        }

                        // Else a Load is required
                        ReportingReports objects = Root().Factory.CreateReportingReports(null, IsReadOnly);
                        objects.Init(WC_PREFIX + "ID='" + m_IDReportingReport.ToString().ToUpper() + "'");
                        return objects[m_IDReportingReport];
                    }
                    else
                    {
                        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ReportingReport");
                    }
                }
                set
                {
                    // OnAccess runs first only when the root allows setters to refresh the member.
                    if (Root().AllowSetterToRefreshMember)
                    {
                        OnAccess();
                    }
                    // When CanChange(true) is false the setter does nothing at all, including the
                    // null check.
                    if (CanChange(true))
                    {
                        if (value != null)
                        {
                            // An object from another root is rejected, and the exception carries
                            // both roots' CosID values.
                            if (Root() == value.Root())
                            {
                                m_IDReportingReport = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                            }
                        }
                        else
                        {
                            throw new DWCoreEmptyArgumentException("ReportingReport");
                        }
                        // Marks the object changed only after the new ID has been stored.
                        SetChanged();
                    }
                }
            }
            #endregion
            #region ReportingScript

            /// <summary>
            /// شناسه اسکریپت مربوط به گزارش
            /// </summary>
            public Guid ReportingScriptID
            {
                get
                {
                    return m_IDReportingScript;
                }
                internal set
                {
                    m_IDReportingScript = value;
                }
            }


            /// <summary>
            /// اسکریپت مربوط به گزارش
            /// </summary>
            public ReportingScript ReportingScript
            {
                get
                {
                    // Same resolution as ReportingReport, against ReportingScript objects in the
                    // cache and a ReportingScripts load.
                    if (m_IDReportingScript != System.Guid.Empty)
                    {
                        ITreeBase obj = Root().Cache.GetObject(m_IDReportingScript);
                        if (obj is ReportingScript)
                        {
                            return (ReportingScript)obj;
                        }

                        // Else a Load is required
                        ReportingScripts objects = Root().Factory.CreateReportingScripts(null, IsReadOnly);
                        objects.Init(WC_PREFIX + "ID='" + m_IDReportingScript.ToString().ToUpper() + "'");
                        return objects[m_IDReportingScript];
                    }
                    else
                    {
                        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ReportingScript");
                    }
                }
                set
                {
                    if (Root().AllowSetterToRefreshMember)
                    {
                        OnAccess();
                    }
                    // Same rules as the ReportingReport setter: optional OnAccess, silent no-op
                    // without CanChange, null and foreign-root values rejected.
                    if (CanChange(true))
                    {
                        if (value != null)
                        {
                            if (Root() == value.Root())
                            {
                                m_IDReportingScript = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                            }
                        }
                        else
                        {
                            throw new DWCoreEmptyArgumentException("ReportingScript");
                        }
                        SetChanged();
                    }
                }
            }
    #endregion

            /// <summary>
            /// m_ID is only readable through ID and Identification; the two link IDs are also
            /// reachable through the ReportingReportID and ReportingScriptID properties.
            /// </summary>
            private Guid m_ID;
            private Guid m_IDReportingReport;
            private Guid m_IDReportingScript;
    #endregion
    #endregion
}
}
