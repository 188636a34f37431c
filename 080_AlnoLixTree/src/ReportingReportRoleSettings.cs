/*
 * Typed collection of role settings belonging to a report, built on DataCollectionBase. Items live
 * in m_diction under their GUID. Reads through the GUID indexer and GetEnumerator call
 * CheckTimeStamp and OnAccess first, and the position indexer can follow m_orderlist. CreateMember
 * turns query rows into items, Add creates a New item whose IDFolderReport is the parent's GUID,
 * and RummageTrashcan returns a read-only trash collection or null.
 */
using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ReportingReportRoleSettings : DataCollectionBase
	{
		protected internal ReportingReportRoleSettings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

		public ReportingReportRoleSetting this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				// A missing key returns null, or throws when Root's IndexerThrowsException is set.
				if (obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ReportingReportRoleSetting)obj;
			}
		}

		public ReportingReportRoleSetting this[int Index]
		{
			get
			{
				int key = -1;
				ReportingReportRoleSetting obj = null;

				// With no order list, position is enumeration order; otherwise m_orderlist maps
				// position to GUID.
				if (m_orderlist == null)
				{
					ReportingReportRoleSettingsEnumerator enumerator = GetEnumerator();
					while (enumerator.MoveNext())
					{
						key++;
						obj = enumerator.Current;
						if (key == Index)
							return obj;
					}
				}
				else
				{
					// An index past the list first appends every dictionary GUID not yet listed.
					// For example, 4 listed plus 1 new item makes index 4 valid.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase tmpObj = (DataObjectBase)de.Value;
							Guid tmpId = tmpObj.Identification();
							if (!m_orderlist.ContainsValue(tmpId))
								m_orderlist.Add(m_orderlist.Count, tmpObj.Identification());
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// The lookup goes through the GUID indexer, so its null or throw rule
						// applies to stale list entries.
						return this[id];
					}
				}
				return null;
			}
		}

		#region Inner type : ReportingReportRoleSettingsEnumerator
		public class ReportingReportRoleSettingsEnumerator
		{
			private IEnumerator baseEnumerator;

			public ReportingReportRoleSettingsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingReportRoleSetting Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ReportingReportRoleSetting)((DictionaryEntry)obj).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion

		public ReportingReportRoleSettingsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingReportRoleSettingsEnumerator(base.GetEnumerator());
		}

		public ReportingReportRoleSettings RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// Parentless, read-only and flagged as trash, but sharing this collection's Root and
			// where clause.
			ReportingReportRoleSettings tmpColl = new ReportingReportRoleSettings(null, true);
			tmpColl.m_isTrash = true;
			tmpColl.Root(Root());
			tmpColl.m_WhereClause = m_WhereClause;
		
			foreach (DictionaryEntry de in m_trashcan)
			{
				ReportingReportRoleSetting trashObj = (ReportingReportRoleSetting)de.Value;
				if (trashObj != null)
					tmpColl.m_diction.Add(trashObj.Identification(), trashObj);
			}
			// When the in-memory trashcan held nothing, Refresh(true) is tried and the items it
			// yields are stored in m_trashcan. Errors are only logged.
			if (tmpColl.Count == 0)
			{
				try
				{
					tmpColl.Refresh(true);
					foreach (DataObjectBase tmpObj in tmpColl)
						m_trashcan[tmpObj.Identification()] = tmpObj;
				}
				catch (Exception e) { AlnoLix.Tools.Log.LOG.WriteError(e); }
			}
			// No trashed items gives null rather than an empty collection.
			if (tmpColl.Count == 0)
				return null;
			return tmpColl;
		}

		public override string ObjectType()
		{
			return "ReportingObjectRoleSetting";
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
		internal ReportingReport Parent
		{
			// A null parent returns null; a parent of another type throws InvalidCastException.
			get { return (ReportingReport)m_Parent; }
		}

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// Throws if the ID column text is not a GUID.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ReportingReportRoleSetting newObj = Root().Factory.CreateReportingReportRoleSetting(id, this, IsReadOnly);

			if (newObj != null)
            {
                // Only an item that is neither valid nor checked out is filled from the row, so
                // existing data and local edits are kept.
                if (!newObj.IsValid && !newObj.IsCheckedout)
                    newObj.Refresh(dr);
            }

			// Any failure here, including a missing StampStatus column or a null newObj, is
			// swallowed, and the item is returned without status setup.
			try
			{
				EObjectStatus stampStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				newObj.InitStatus(stampStatus, false);
				newObj.PostInitialize();
			}
			catch (Exception) { }
			return newObj;
		}

		public ReportingReportRoleSetting Add()
        {
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// adds a new item to the collection
		/// </summary>
		/// <returns>a new object of ReportingReportRoleSetting if creation is successful null otherwise</returns>
		public ReportingReportRoleSetting Add(Guid id)
		{
			OnAccess();
			ReportingReportRoleSetting ret = null;
			// Read-only collections throw; a null from the factory leaves ret null.
			if (!IsReadOnly)
			{
				ReportingReportRoleSetting newObj = Root().Factory.CreateReportingReportRoleSetting(id, this, IsReadOnly);
				if (newObj != null)
				{
                    newObj.InitStatus(EObjectStatus.New, true);
					
					// Requires a non-null parent; its GUID becomes the new setting's
					// IDFolderReport before PostInitialize runs.
					newObj.IDFolderReport = m_Parent.Identification();
					
                    newObj.PostInitialize();
					AddMemberToCollection(newObj);
					ret = newObj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return ret;
		}     
	}
}
