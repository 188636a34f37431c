/*
 * Typed collection of ProjectDataSourceSetting objects held in the base class's dictionary, keyed
 * by Guid. Members are looked up by Guid or by position, and the position lookup uses the base
 * order list when there is one. CreateMember builds objects from database rows, Add creates new
 * ones linked to a parent ProjectDataSource, and RummageTrashcan gathers deleted items into a
 * separate read-only collection.
 */
using System;
using System.Collections.Generic;
using AlnoLix.Tools;
using System.Data;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree
{
	[Serializable]
    public class ProjectDataSourceSettings : DataCollectionBase
    {
		#region Constructors

		protected internal ProjectDataSourceSettings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

		#endregion
		#region Properties

		public ProjectDataSourceSetting this[Guid key]
		{
			get
			{
				this.CheckTimeStamp();
				OnAccess();
				object obj = this.m_diction[key];
				// A missing key returns null unless the root has IndexerThrowsException set.
				if (obj == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ProjectDataSourceSetting)obj;
			}
		}

		#endregion
		#region Methods

		public ProjectDataSourceSetting this[int Index]
		{
			get
			{
				int i = -1;
				ProjectDataSourceSetting theObj = null;

				if (this.m_orderlist == null)
				{
					ProjectDataSourceSettingsEnumerator myEnum = this.GetEnumerator();
					while (myEnum.MoveNext())
					{
						i ++;
						theObj = myEnum.Current;
						if (i == Index)
						{
							return theObj;
						}
					}
				}
				else 
				{
					// Before lookup, any dictionary member not yet in the order list is appended
					// under the next position. For example, with two ordered entries and three
					// members, Index 2 appends the third member at key 2 and returns it.
					if (Index >= this.m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry entry in this.m_diction)
						{
							DataObjectBase item = (DataObjectBase)entry.Value;
							Guid itemID = item.Identification();

							if (!this.m_orderlist.ContainsValue(itemID))
							{
								this.m_orderlist.Add(this.m_orderlist.Count,item.Identification());
							}
						}
					}
					if (Index < this.m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}

				}

				return null;
			}
			
		}
	
		public ProjectDataSourceSettingsEnumerator GetEnumerator() 
		{ 
			this.CheckTimeStamp();
			OnAccess();
			return new ProjectDataSourceSettingsEnumerator(base.GetEnumerator());
		}

		public class ProjectDataSourceSettingsEnumerator
		{
			public ProjectDataSourceSettingsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public ProjectDataSourceSetting Current
			{
				get
				{
					object obj = this.baseEnumerator.Current;
					return (ProjectDataSourceSetting) ((System.Collections.DictionaryEntry) obj).Value;

				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}

			private System.Collections.IEnumerator baseEnumerator;
		}

		public ProjectDataSourceSettings RummageTrashcan()
		{
			this.CheckTimeStamp();
			OnAccess();
			// The result is a separate read-only trash collection with no parent that uses this
			// collection's where clause.
			ProjectDataSourceSettings allItems = new ProjectDataSourceSettings(null, true);
			allItems.m_isTrash = true;
			allItems.Root(this.Root());
			allItems.m_WhereClause = this.m_WhereClause;
			foreach (object obj in this.m_trashcan)
			{
				ProjectDataSourceSetting objItem = (ProjectDataSourceSetting)((System.Collections.DictionaryEntry)obj).Value;
				if (objItem != null)
				{
					allItems.m_diction.Add(objItem.Identification(), objItem);
				}
			}
			// Only when the cached trashcan gives nothing is the database queried, and the items
			// found are copied back into this collection's trashcan for later calls.
			if (allItems.Count == 0)
			{
				try
				{
					allItems.Refresh(true);
					foreach (DataObjectBase item in allItems)
					{
						this.m_trashcan[item.Identification()] = item;
					}
				}
				catch (Exception ex)
				{
					// Load errors are logged and not thrown, so the caller then gets null.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			if (allItems.Count == 0) return null;
			else return allItems;
		}

		#endregion

		#region Structure related methods

		public override string ObjectType()
		{
			return "ProjectDataSourceSetting";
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

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid ID = new Guid(dr[this.IdentificationColumn()].ToString());
			ProjectDataSourceSetting theObj = this.Root().Factory.CreateProjectDataSourceSetting(ID, this, this.IsReadOnly);

			if (theObj != null) 
			{
				// Rows are applied only to objects that are neither valid nor checked out, so a
				// checked-out object keeps its in-memory changes.
				if (!theObj.IsValid && !theObj.IsCheckedout)  theObj.Refresh(dr);
			}

			try 
			{
				// If the StampStatus column cannot be read or converted, the exception is ignored
				// and both InitStatus and PostInitialize are skipped.
				EObjectStatus theStatus = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				theObj.InitStatus(theStatus, false);
				theObj.PostInitialize();
			}
			catch (Exception) {}

			return theObj;
		}

		public ProjectDataSourceSetting Add()
		{
			return this.Add(Guid.NewGuid());
		}

		public ProjectDataSourceSetting Add(Guid id)
		{
			OnAccess();
			ProjectDataSourceSetting theObj = null;
			// A read-only collection throws instead of returning null.
			if (!this.IsReadOnly)
			{
				theObj = this.Root().Factory.CreateProjectDataSourceSetting(id, this, this.IsReadOnly);
				if (theObj != null)
				{
					theObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					if (this.m_Parent is ProjectDataSource) 
					{
						// When the owner is a ProjectDataSource, the new setting is linked to it
						// before PostInitialize runs and before it is added.
						theObj.ProjectDataSource = (ProjectDataSource)this.m_Parent;
					}
					theObj.PostInitialize();
					AddMemberToCollection(theObj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return theObj;
		}

		#endregion

	}
}
