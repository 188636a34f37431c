/*
 * Holds ReportingReportVariableVar objects keyed by their GUID in the base dictionary and adds
 * typed access to them. Members can be found by GUID, or by position using either dictionary order
 * or the base order list, and each access first runs CheckTimeStamp and OnAccess. CreateMember
 * builds members from data rows through the root factory, and Add creates new ones linked to a
 * parent variable. RummageTrashcan gathers deleted members into a separate read-only collection.
 */
using System;
using AlnoLix.Tools;
using AlnoLix.Tree;
using AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
	public class ReportingReportVariableVars : DataCollectionBase
	{
		/// <summary>
		/// Unwraps the DictionaryEntry values of the base enumerator into typed members.
		/// </summary>
		public class ReportingReportVariableVarsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ReportingReportVariableVarsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public ReportingReportVariableVar Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					return (ReportingReportVariableVar)((System.Collections.DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}

		protected internal ReportingReportVariableVars(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// A missing key returns null, or throws when the root is set to make indexers throw.
		/// </summary>
		public new ReportingReportVariableVar this[System.Guid key]
		{
			get
			{
				base.CheckTimeStamp();
				base.OnAccess();
				object obj = this.m_diction[key];
				if (obj == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ReportingReportVariableVar)obj;
			}
		}

		/// <summary>
		/// Without an order list, positions follow dictionary enumeration order. With one, an index
		/// past its end first appends every dictionary member not yet listed, then maps the
		/// position to an ID and reads it through the GUID indexer. Example: with an order list of
		/// 2 and a dictionary of 3, Index 2 appends the third member at position 2 and returns it,
		/// while Index 5 still returns null.
		/// </summary>
		public ReportingReportVariableVar this[int Index]
		{
			get
			{
				int num = -1;
				ReportingReportVariableVar reportingReportVariableVar = null;
				if (base.m_orderlist == null)
				{
					ReportingReportVariableVars.ReportingReportVariableVarsEnumerator enumerator = this.GetEnumerator();
					while (enumerator.MoveNext())
					{
						num++;
						reportingReportVariableVar = enumerator.Current;
						if (num == Index)
						{
							return reportingReportVariableVar;
						}
					}
				}
				else
				{
					if (Index >= base.m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry dictionaryEntry in this.m_diction)
						{
							DataObjectBase dataObjectBase = (DataObjectBase)dictionaryEntry.Value;
							System.Guid id = dataObjectBase.Identification();
							if (!base.m_orderlist.ContainsValue(id))
							{
								base.m_orderlist.Add(base.m_orderlist.Count, dataObjectBase.Identification());
							}
						}
					}
					if (Index < base.m_orderlist.Count)
					{
						System.Guid key = base.m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}

		public ReportingReportVariableVars.ReportingReportVariableVarsEnumerator GetEnumerator()
		{
			base.CheckTimeStamp();
			base.OnAccess();
			return new ReportingReportVariableVars.ReportingReportVariableVarsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Builds a read-only collection marked as trash, with this root and where clause, and
		/// fills it from the trashcan entries.
		/// </summary>
		public ReportingReportVariableVars RummageTrashcan()
		{
			base.CheckTimeStamp();
			base.OnAccess();
			ReportingReportVariableVars reportingReportVariableVars = new ReportingReportVariableVars(null, true);
			reportingReportVariableVars.m_isTrash = true;
			reportingReportVariableVars.Root(this.Root());
			reportingReportVariableVars.m_WhereClause = base.m_WhereClause;
			foreach (object obj in base.m_trashcan)
			{
				System.Collections.DictionaryEntry dictionaryEntry = (System.Collections.DictionaryEntry)obj;
				ReportingReportVariableVar reportingReportVariableVar = (ReportingReportVariableVar)dictionaryEntry.Value;
				if (reportingReportVariableVar != null)
				{
					reportingReportVariableVars.m_diction.Add(reportingReportVariableVar.Identification(), reportingReportVariableVar);
				}
			}
			// When the trashcan is empty, tries to refresh the trash collection and copies what it
			// finds back into the trashcan; a failure is logged and leaves the collection empty.
			if (reportingReportVariableVars.Count == 0)
			{
				try
				{
					reportingReportVariableVars.Refresh(true);
					foreach (DataObjectBase dataObjectBase in reportingReportVariableVars)
					{
						base.m_trashcan[dataObjectBase.Identification()] = dataObjectBase;
					}
				}
				catch (System.Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}
			// Returns null rather than an empty collection.
			if (reportingReportVariableVars.Count == 0)
			{
				return null;
			}
			return reportingReportVariableVars;
		}

		public override string ObjectType()
		{
			return "ReportingReportVariableVar";
		}

		internal override string IdentificationColumn()
		{
			return "ID";
		}

		internal override bool IsSsoMember()
		{
			return false;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		internal override bool CheckoutEnabled()
		{
			return true;
		}

		/// <summary>
		/// The row must carry the ID column as a GUID string. A member that is already valid or
		/// checked out is not refreshed from the row, so its current state is kept; its status then
		/// comes from StampStatus.
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
			ReportingReportVariableVar reportingReportVariableVar = this.Root().Factory.CreateReportingReportVariableVar(id, this, base.IsReadOnly);
			if (reportingReportVariableVar != null && !reportingReportVariableVar.IsValid && !reportingReportVariableVar.IsCheckedout)
			{
				reportingReportVariableVar.Refresh(dr);
			}
			try
			{
				int val = System.Convert.ToInt32(dr["StampStatus"]);
				AlnoLix.ServerAPI.Database.EObjectStatus s = (AlnoLix.ServerAPI.Database.EObjectStatus)val;
				reportingReportVariableVar.InitStatus(s, false);
				reportingReportVariableVar.PostInitialize();
			}
			catch (System.Exception)
			{
			}
			return reportingReportVariableVar;
		}

		public ReportingReportVariableVar Add()
		{
			return this.Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// Read-only collections throw. The new member gets status New, is linked to the parent
		/// variable when the parent is one, and is initialized before it is added. Null is returned
		/// if the factory yields nothing.
		/// </summary>
		public ReportingReportVariableVar Add(System.Guid id)
		{
			base.OnAccess();
			ReportingReportVariableVar reportingReportVariableVar = null;
			if (!base.IsReadOnly)
			{
				ReportingReportVariableVar newMember = this.Root().Factory.CreateReportingReportVariableVar(id, this, base.IsReadOnly);
				if (newMember != null)
				{
					newMember.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					if (this.m_Parent is ReportingReportVariable)
					{
						newMember.ReportingReportVariable = (ReportingReportVariable)this.m_Parent;
					}
					newMember.PostInitialize();
					base.AddMemberToCollection(newMember);
					reportingReportVariableVar = newMember;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return reportingReportVariableVar;
		}
	}
}
