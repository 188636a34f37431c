/*
 * Manages the ReportingBookFolderUserSetting members belonging to a ReportingBookFolder as one
 * keyed collection. Lookup works by Guid through m_diction, by position through m_orderlist, or by
 * enumeration when there is no order list. New members come either from database rows in
 * CreateMember or from Add, which links them to the parent's identification. Both paths call
 * InitStatus before PostInitialize. RummageTrashcan produces an independent read-only collection
 * of trashed members, reusing m_trashcan and refreshing from the store only when that cache is
 * empty.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;

	using AlnoLix.Tools;
	using AlnoLix.Tools.Configuration;
	using AlnoLix.Tools.Log;
	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Transaction;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.ServerLibrary;

	/// <summary>
	/// Implements a member collection to store ReportingObjectUserSettingCollection.
	/// </summary>
	public class ReportingBookFolderUserSettings : DataCollectionBase
	{
		/// <summary>
		/// Constructor to setup the collection
		/// </summary>
		/// <param name="Parent">Parent object, i.e. Root</param>
		/// <param name="ReadOnly">Initialize as read-only collection? (Members are instantiated as read only)</param>
		protected internal ReportingBookFolderUserSettings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#region Public Properties and Methods

		/// <summary>
		/// Indexer for members to support indexed access to members via key with exception
		/// </summary>
		public new ReportingBookFolderUserSetting this[Guid key]
		{
			get
			{
				CheckTimeStamp();

				OnAccess();
				// When no member has this key the result is null, which is thrown on or returned
				// depending on the root's IndexerThrowsException.
				object obj = m_diction[key];

				if (obj == null)
				{
					if (this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
					}
				}
				return (ReportingBookFolderUserSetting)obj;
			}
		}

		/// <summary>
		/// To support access by index.
		/// </summary>
		/// <param name="Index">The index to access</param>
		/// <returns>ReportingBookFolderUserSetting</returns>
		public new ReportingBookFolderUserSetting this[int Index]
		{
			get
			{
				// Starting at -1 makes the first member index 0. Asking for Index 1 in a
				// collection of three returns the second member; a larger Index ends the loop and
				// returns null.
				int count = - 1;
				ReportingBookFolderUserSetting member = null;

				if (m_orderlist == null)
				{
					ReportingBookFolderUserSettingsEnumerator iter = this.GetEnumerator();
					while(iter.MoveNext())
					{
						count++;
						member = iter.Current;

						if (count == Index)
							return member;
					}
				}
				else
				{
					// Members added after the order list was built are appended only when the
					// requested Index lies beyond it. Each new id is stored under the current
					// Count, so positions stay consecutive.
					if (Index >= m_orderlist.Count)
					{
						//// Make sure any added objects are in the m_orderlist
						foreach (System.Collections.DictionaryEntry entry in m_diction)
						{
							DataObjectBase dataObject = (DataObjectBase)entry.Value;
							Guid id = dataObject.Identification();

							// add new item
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count , dataObject.Identification());
						}// end for each
					}// end if

					// An Index that is still too large after appending gives null.
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// Routing through the Guid indexer repeats the time-stamp and access
						// checks and applies the throw-on-missing rule.
						return this[id];
					}
				}

				// if no data found return null
				return null;
			}
		}
		public ReportingBookFolderUserSettingsEnumerator GetEnumerator()
		{
			// The time-stamp check and OnAccess run on every enumeration, before the base
			// enumerator is wrapped.
			CheckTimeStamp();
			OnAccess();
			return new ReportingBookFolderUserSettingsEnumerator(base.GetEnumerator());
		}

		public ReportingBookFolderUserSettings RummageTrashcan()
		{			
			CheckTimeStamp();

			OnAccess();

			// The result is detached from any parent and created read-only. Copying the root and
			// where clause lets Refresh(true) query the trashed rows.
			ReportingBookFolderUserSettings trashcan = new ReportingBookFolderUserSettings(null, true);
			trashcan.m_isTrash = true;
			trashcan.Root(this.Root());
			trashcan.m_WhereClause = this.m_WhereClause;

			foreach (object obj in m_trashcan)
			{
				ReportingBookFolderUserSetting member = (ReportingBookFolderUserSetting) ((System.Collections.DictionaryEntry) obj).Value;
				if (member != null)
				{
					trashcan.m_diction.Add(member.Identification(), member);
				}
			}
			// A refresh runs only when the cached trash gave nothing, and what it loads is cached
			// back into m_trashcan for later calls.
			if (trashcan.Count == 0)
			{
				try
				{
					trashcan.Refresh(true);					
					foreach (DataObjectBase member in trashcan)
					{
						this.m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception ex)
				{
					// Errors from the refresh are logged and not rethrown.
					LOG.WriteError(ex);
				}
			}
			// Callers receive null, not an empty collection, when there is no trash.
			if (trashcan.Count == 0)
			{
				return null;
			}
			else
			{
				return trashcan;
			}
		}
		#endregion




		#region Required public overrides

		public override string ObjectType()
		{
			// This name appears in the exceptions this collection throws for missing members and
			// read-only adds.
			return "ReportingObjectUserSetting";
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
		#endregion


		/// <summary>
		/// Allow easy reference to the parent object of this collection.
		/// </summary>
		internal ReportingBookFolder Parent
		{
			get
			{
				// The cast fails if the parent is not a ReportingBookFolder; a null parent, as in
				// the trash collection, gives null.
				return (ReportingBookFolder) m_Parent;
			}
		}


		#region Private Instantiate a new member

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID value is converted to text and parsed as a Guid; a malformed value throws to
			// the caller.
			Guid Id = new Guid(Convert.ToString(dr[this.IdentificationColumn()]));
			ReportingBookFolderUserSetting newTreeObj = this.Root().Factory.CreateReportingBookFolderUserSetting(Id, this, this.IsReadOnly);
      
			if (newTreeObj != null)
			{
				// The row is applied only to an object that is not yet valid and not checked out,
				// which leaves checked-out edits untouched.
				if (!newTreeObj.IsValid && !newTreeObj.IsCheckedout)
				{
					newTreeObj.Refresh(dr);
				}

				// A bad or missing StampStatus is caught silently, and the member is returned
				// without its status set or PostInitialize called.
				try
				{
					EObjectStatus stampStatus = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]); // Load status from database
					newTreeObj.InitStatus(stampStatus, false);
					newTreeObj.PostInitialize();
				}
				catch (Exception)
				{}
			}
			return newTreeObj;
		}
		#endregion

		#region Support to Add new data to a Collection

		public ReportingBookFolderUserSetting Add()
		{
			return Add(Guid.NewGuid());
		}
		
		public ReportingBookFolderUserSetting Add(Guid id)
		{
			OnAccess();
			ReportingBookFolderUserSetting newtreeobj = null;
			// Adding to a read-only collection, the trash collection among them, throws
			// CollectionIsReadOnlyException.
			if (!this.IsReadOnly)
			{
				newtreeobj = this.Root().Factory.CreateReportingBookFolderUserSetting(id, this, this.IsReadOnly);
				if (newtreeobj != null)
				{					
					newtreeobj.InitStatus(EObjectStatus.New, true); // New unconnected
					// The new member is tied to the parent folder by its identification before
					// PostInitialize runs and before it joins the collection.
					newtreeobj.IDFolderReport = this.m_Parent.Identification();
					newtreeobj.PostInitialize();
					this.AddMemberToCollection(newtreeobj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			// This is null when the factory produced no object.
			return newtreeobj;
		}
		#endregion


		#region Enumeration Class
		/// <summary>
		/// Access to the members in the collection
		/// </summary>
		public class ReportingBookFolderUserSettingsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			public ReportingBookFolderUserSettingsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ReportingBookFolderUserSetting Current 
			{
				get
				{
					object obj = baseEnumerator.Current;
					// Each base item is expected to be a DictionaryEntry holding the member as its
					// Value.
					return (ReportingBookFolderUserSetting) ((System.Collections.DictionaryEntry) obj).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion


	}
}
