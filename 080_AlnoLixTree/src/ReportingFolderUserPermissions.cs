/*
 * Typed collection of reporting folder user permissions built on DataCollectionBase. Items live in
 * m_diction keyed by GUID, and the GUID indexer and GetEnumerator call CheckTimeStamp and OnAccess
 * before reading. The position indexer follows m_orderlist when one exists. CreateMember builds
 * items from query rows through Root's factory, Add creates New items linked to a parent folder,
 * and RummageTrashcan returns removed items as a separate read-only collection.
 */
using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	public class ReportingFolderUserPermissions : DataCollectionBase
	{
		protected internal ReportingFolderUserPermissions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

		public ReportingFolderUserPermission this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				// A missing key yields null unless Root's IndexerThrowsException is set, in which
				// case it throws.
				if (obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ReportingFolderUserPermission)obj;
			}
		}

		public ReportingFolderUserPermission this[int Index]
		{
			get
			{
				int key = -1;
				ReportingFolderUserPermission obj = null;

				// Without an order list, Index counts entries in enumeration order. With one, the
				// list maps each position to a GUID.
				if (m_orderlist == null)
				{
					ReportingFolderUserPermissionsEnumerator enumerator = GetEnumerator();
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
					// When Index is beyond the order list, GUIDs that are in the dictionary but
					// not yet listed are appended. For example, a list of 3 plus 2 unlisted items
					// grows to cover indices 3 and 4.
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
						// Goes through the GUID indexer, so a listed GUID no longer in the
						// dictionary gives null or throws according to IndexerThrowsException.
						return this[id];
					}
				}
				return null;
			}
		}

		#region Inner type : ReportingFolderUserPermissionsEnumerator
		public class ReportingFolderUserPermissionsEnumerator
		{
			private IEnumerator baseEnumerator;

			public ReportingFolderUserPermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingFolderUserPermission Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ReportingFolderUserPermission)((DictionaryEntry)obj).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion

		public ReportingFolderUserPermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingFolderUserPermissionsEnumerator(base.GetEnumerator());
		}

		public ReportingFolderUserPermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// The result has no parent, is read-only and marked as trash, but shares this
			// collection's Root and where clause.
			ReportingFolderUserPermissions tmpColl = new ReportingFolderUserPermissions(null, true);
			tmpColl.m_isTrash = true;
			tmpColl.Root(Root());
			tmpColl.m_WhereClause = m_WhereClause;
		
			foreach (DictionaryEntry de in m_trashcan)
			{
				ReportingFolderUserPermission trashObj = (ReportingFolderUserPermission)de.Value;
				if (trashObj != null)
					tmpColl.m_diction.Add(trashObj.Identification(), trashObj);
			}
			// If the in-memory trashcan gave nothing, Refresh(true) is tried and every item it
			// yields is copied back into m_trashcan. Any exception is logged, not thrown.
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
			// An empty result is returned as null, not as an empty collection.
			if (tmpColl.Count == 0)
				return null;
			return tmpColl;
		}

		public override string ObjectType()
		{
			return "ReportingObjectUserPermission";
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

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column text must parse as a GUID, otherwise the Guid constructor throws.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ReportingFolderUserPermission newObj = Root().Factory.CreateReportingFolderUserPermission(id, this, IsReadOnly);

			if (newObj != null)
            {
                // Row data is applied only to an item that is neither valid nor checked out, so an
                // item already holding data or local edits keeps its fields.
                if (!newObj.IsValid && !newObj.IsCheckedout)
                    newObj.Refresh(dr);
            }

			// A missing or non-numeric StampStatus, or a null newObj, is swallowed here. The item
			// is then returned without InitStatus and PostInitialize.
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus stampStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				newObj.InitStatus(stampStatus, false);
				newObj.PostInitialize();
			}
			catch (Exception) { }
			return newObj;
		}

		public ReportingFolderUserPermission Add()
        {
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// adds a new item to the collection
		/// </summary>
		/// <returns>a new object of ReportingFolderUserPermission if creation is successful null otherwise</returns>
		public ReportingFolderUserPermission Add(Guid id)
		{
			OnAccess();
			ReportingFolderUserPermission ret = null;
			// A read-only collection throws CollectionIsReadOnlyException; a null from the factory
			// makes Add return null.
			if (!IsReadOnly)
			{
				ReportingFolderUserPermission newObj = Root().Factory.CreateReportingFolderUserPermission(id, this, IsReadOnly);
				if (newObj != null)
				{
                    newObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					
					// The folder link is set only when the parent is a ReportingFolder, and before
					// PostInitialize runs.
					if (m_Parent is ReportingFolder)
					    newObj.ReportingFolder = (ReportingFolder)m_Parent;
					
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
