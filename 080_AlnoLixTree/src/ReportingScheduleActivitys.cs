/*
 * Keeps the ReportingScheduleActivity members of one ReportingSchedule in a dictionary keyed by
 * Guid and gives typed access by key, by position and by enumeration. Members come in through two
 * paths. CreateMember builds them from data rows and sets their stored status, and Add creates a
 * new member linked to the parent schedule. Key lookup and enumeration call CheckTimeStamp and
 * OnAccess first. RummageTrashcan builds a separate read-only collection from the trashcan
 * entries.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.Collections;
	using System.ComponentModel;
	using System.Security;

	using AlnoLix.ServerAPI.Security;
	using AlnoLix.ServerAPI.Database;

    using AlnoLix.Tools.Log;

	public class ReportingScheduleActivitys : DataCollectionBase
	{
		#region Constructors / init / clear
		/// <summary>
		/// Initializes a new instance of the <see cref="ReportingScheduleActivitys"/> class.
		/// </summary>
		/// <param name="Parent">The parent.</param>
		/// <param name="ReadOnly">if set to <c>true</c> [read only].</param>
		protected internal ReportingScheduleActivitys(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Public Properties
		/// <summary>
		/// Gets the <see cref="ReportingScheduleActivity"/> with the specified key.
		/// </summary>
		public ReportingScheduleActivity this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();

				OnAccess();

				// A null entry becomes MemberDoesNotExistOrIsNotAccessibleException only when the
				// root's IndexerThrowsException is set; otherwise null is returned.
				object o = m_diction[key];

				if (o == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}

				return (ReportingScheduleActivity) o;
			}
		}


		/// <summary>
		/// Gets the <see cref="ReportingScheduleActivity"/> with the specified index.
		/// </summary>
		public ReportingScheduleActivity this[Int32 Index]
		{
			get
			{
				Int32 i = -1;
				ReportingScheduleActivity o = null;

				// Without an order list, position follows enumeration order, and an Index that is
				// negative or past the end gives null.
				if (m_orderlist == null)
				{
					foreach (ReportingScheduleActivity activity in this)
					{
						i++;

						o = activity;
						if (i == Index)
						{
							return o;
						}
					}
				}
				else
				{
					// A short order list is first extended with each member of m_diction it lacks,
					// at the next free position: with positions 0 to 2 listed and five members
					// held, the two missing IDs take positions 3 and 4, and Index 4 then resolves
					// through the Guid indexer.
					if (Index >= m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = (DataObjectBase) de.Value;
							System.Guid key = dob.Identification();
							if (!m_orderlist.ContainsValue(key))
							{
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
							}
						}
					}

					if (Index < m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		}




		#endregion

		#region ICollectionPublicMethods
		/// <summary>
		/// Gets the enumerator.
		/// </summary>
		/// <returns>enumerator</returns>
		public ReportingScheduleActivitysEnumerator GetEnumerator()
		{
			CheckTimeStamp();

			OnAccess();
			// Current casts each item of the base enumerator to DictionaryEntry and its Value to
			// an activity, so the base must enumerate such entries.
			return new ReportingScheduleActivitysEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Rummages the trashcan.
		/// </summary>
		public ReportingScheduleActivitys RummageTrashcan()
		{
			CheckTimeStamp();

			OnAccess();
			// The result has no parent and is read-only; it is marked as trash and takes this
			// collection's root and where clause before any refresh.
			ReportingScheduleActivitys newCol = new ReportingScheduleActivitys(null, true);
			newCol.m_isTrash = true;
			newCol.Root(Root());
			newCol.m_WhereClause = m_WhereClause;

			foreach (System.Collections.DictionaryEntry de in m_trashcan)
			{
				ReportingScheduleActivity item = (ReportingScheduleActivity) de.Value;
				if (item != null)
				{
					newCol.m_diction.Add(item.Identification(), item);
				}
			}

			// A refresh is tried only when the trashcan gave nothing; loaded items are copied into
			// this collection's trashcan, and any exception is logged and swallowed, so callers
			// get null rather than an error or an empty collection.
			if (newCol.Count == 0)
			{
				try
				{
					newCol.Refresh(true);
					foreach (DataObjectBase item in newCol)
					{
						m_trashcan[item.Identification()] = item;
					}
				}
				catch (System.Exception exc)
				{
					LOG.WriteError(exc);
				}
			}
			if (newCol.Count == 0)
			{
				return null;
			}
			return newCol;
		}

		#endregion


		public override string ObjectType()
		{
			return "ReportingScheduleActivity";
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


		internal ReportingSchedule Parent
		{
			get { return (ReportingSchedule) m_Parent; }
		}

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The key column must hold Guid text; a null or malformed value throws here before any
			// member is created.
			System.Guid key = new System.Guid(dr[IdentificationColumn()].ToString());

			ReportingScheduleActivity dob = Root().Factory.CreateReportingScheduleActivity(key, this, IsReadOnly);

			// Row data is applied only to a member that is neither valid nor checked out, so a
			// checked-out member keeps its current values.
			if (dob != null && !dob.IsValid && !dob.IsCheckedout)
			{
				dob.Refresh(dr);
			}

			// Any exception here is swallowed: a missing or non-numeric StampStatus leaves the
			// status unset and skips PostInitialize, yet the member is still returned.
			try
			{
				EObjectStatus status = (EObjectStatus) System.Convert.ToInt32(dr["StampStatus"]);
				dob.InitStatus(status, false);
				dob.PostInitialize();
			}
			catch (System.Exception)
			{
			}

			return dob;
		}


		#region AddMethods

		public ReportingScheduleActivity Add()
		{
			return Add(System.Guid.NewGuid());
		}

		public ReportingScheduleActivity Add(System.Guid id)
		{
			OnAccess();

			ReportingScheduleActivity newMember = null;

			if (!IsReadOnly)
			{
				newMember = Root().Factory.CreateReportingScheduleActivity(id, this, IsReadOnly);
				if (newMember != null)
				{
					newMember.InitStatus(EObjectStatus.New, true);
					// The new member is marked New and given the parent schedule's ID before
					// PostInitialize and before it joins the collection.
					newMember.IDReportingSchedule = m_Parent.Identification();

					newMember.PostInitialize();

					AddMemberToCollection(newMember);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return newMember;
		}

		#endregion

		/// <summary>
		/// Enumerates the members of the collection.
		/// </summary>
		public class ReportingScheduleActivitysEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			/// <summary>
			/// Initializes a new instance of the <see cref="ReportingScheduleActivitysEnumerator"/> class.
			/// </summary>
			/// <param name="baseEnum">The enumerator of the underlying dictionary.</param>
			public ReportingScheduleActivitysEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves to the next member.
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Gets the current member.
			/// </summary>
			public ReportingScheduleActivity Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ReportingScheduleActivity) ((System.Collections.DictionaryEntry) current).Value;
				}
			}

			/// <summary>
			/// Resets the enumerator.
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

	}
}
