using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{

	/// <summary>
	/// Contains all used ProjectOrModelUserSettings sorted by ProjectOrModelUserSetting.ID (Hashtable).
	/// </summary>
	public class ReportingUserSettings : DataCollectionBase
	{

		/// <summary>
		/// Contains an enumerator for ReportingUserSettings.
		/// </summary>
		public class ReportingUserSettingsEnumerator
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// Constructor needed for enumerator of ReportingUserSettings (FOR INTERNAL USE).
			/// </summary>
			/// <param name="baseEnum">the internal enumerator</param>
			/// <returns></returns>
			public ReportingUserSettingsEnumerator(IEnumerator baseEnum)
			{ 
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// To move to next entry, if possible.
			/// </summary>
			/// <returns>true on success; false if end is reached</returns>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Provides the current entry.
			/// </summary>
			/// <returns>the current ProjectOrModelUserSetting</returns>
			public ReportingUserSetting Current 
			{
				get 
				{ 
					DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
					return ((ReportingUserSetting)(entry.Value)); 
				}
			}

			/// <summary>
			/// Rests the enumeration to its starting position.
			/// </summary>
			public void Reset()  
			{ 
				baseEnumerator.Reset(); 
			}
		}


		protected internal ReportingUserSettings(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// Accesses an ReportingUserSetting by its ID.
		/// </summary>
		/// <param name="key">the ID of this ProjectOrModelUserSetting</param>
		/// <returns>the ProjectOrModelUserSetting obj</returns>
		public ReportingUserSetting this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// A missing ID yields null unless the root is set to throw.
				object obj = m_diction[key];
				if (obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ReportingUserSetting)obj;
			}
		}

		/// <summary>
		/// Accesses an ProjectOrModelUserSetting by its position
		/// </summary>
		/// <param name="Index"></param>
		/// <returns></returns>
		public ReportingUserSetting this[int Index]
		{
			get
			{
				int i = -1;
				ReportingUserSetting obj = null;
				if (this.m_orderlist == null)
				{
					ReportingUserSettingsEnumerator enumerator = this.GetEnumerator();
					while(enumerator.MoveNext())
					{
						i++;
						obj = enumerator.Current;
						if (i == Index)
							return obj;
					}
				}
				else
				{
		
					// Past the known end, the order list is extended with IDs not yet listed
					// before retrying.
					if (Index >= this.m_orderlist.Count)
					{
						// refill m_orderlist...
						foreach(DictionaryEntry entry in this.m_diction)
						{
							DataObjectBase dataObj = (DataObjectBase)entry.Value;
							Guid id = dataObj.Identification();
							if (!this.m_orderlist.ContainsValue(id))
								this.m_orderlist.Add(this.m_orderlist.Count, dataObj.Identification());
						}
					}

					if (Index < this.m_orderlist.Count)
					{
						Guid objId = this.m_orderlist[Index];
						return this[objId];
					}
				}
				// Out-of-range positions return null rather than throwing.
				return null;
			}
		}

		/// <summary>
		/// Creates an iterator to loop through all ProjectOrModelUserSettings in this collection.
		/// </summary>
		/// <returns>an ReportingUserSettingsEnumerator object</returns>
		public ReportingUserSettingsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingUserSettingsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Creates an empty memberarray-collection and fills it with all recently deleted ProjectOrModelUserSettings of this collection, including the child collections.
		/// </summary>
		/// <returns>the memberarray-collection with all recently deleted ProjectOrModelUserSettings of this collection, including child collections, or null if there are not any</returns>
		public ReportingUserSettings RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ReportingUserSettings delCol = new ReportingUserSettings(null, true);
			delCol.m_isTrash = true;
			delCol.Root(this.Root());
			delCol.m_WhereClause = m_WhereClause;

			foreach (DictionaryEntry entry in m_trashcan)
			{
				ReportingUserSetting delObj = (ReportingUserSetting)(entry.Value);
				if (delObj != null)
					delCol.m_diction.Add(delObj.Identification(), delObj);
			}
			// The database is asked only when no trash is cached; results are kept in the trash
			// bin.
			if (delCol.Count == 0)
			{
				try
				{
					delCol.Refresh(true);
					foreach(DataObjectBase obj in delCol)
						m_trashcan[obj.Identification()] = obj;
				}
				catch(Exception ex)
				{
					// Load errors are logged only; the caller gets null as if the trash were
					// empty.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			if (delCol.Count == 0)
				return null;
			else
				return delCol;
		}

		/// <summary>
        /// Returns the name of this class (DataObject.ProjectOrModelUserSettings).<b><u>The returned type will be language independent by using DWResource</u></b>
		/// </summary>
		/// <returns>The type of this class (DataObject.ProjectOrModelUserSettings)</returns>
		public override string ObjectType()
		{ 
			return "ProjectOrModelUserSetting";
		}


		/// <summary>
		/// Returns the name of the column that provides the ID for the Objects of this Collection. (FOR INTERNAL USE).
		/// </summary>
		/// <returns>Name of the ID column</returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// Returns information, if the collection is of a SSO type (FOR INTERNAL USE).
		/// </summary>
		/// <returns>true for SSO</returns>
		internal override bool IsSsoMember()
		{ 
			return false;
		}

		/// <summary>
		/// Returns information, if the collection is of a Multiple-Parent type (FOR INTERNAL USE).
		/// </summary>
		/// <returns>true for Multiple-Parent type</returns>
		internal override bool MultipleParentType()
		{ 
			return true;
		}


		/// <summary>
		/// returns if objects in this Collection support Checkout (FOR INTERNAL USE)
		/// </summary>
		/// <returns>true, if Checkout is supported</returns>
		internal override bool CheckoutEnabled()
		{
			return true;
		}


		/// <summary>
		/// Gets the parent-DataObject of this DataCollection (FOR INTERNAL USE).
		/// </summary>
		/// <returns>the parent DataObject</returns>
		internal Reporting Parent
		{
			get
			{
				return (Reporting)m_Parent;
			}
		}

		/// <summary>
		/// Creates an ProjectOrModelUserSetting object from a DataRow, sets its initial status and returns the object (FOR INTERNAL USE).
		/// </summary>
		/// <param name="dr">the DataRow (DB)</param>
		/// <returns></returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid ID = new Guid(dr[this.IdentificationColumn()].ToString());
			ReportingUserSetting newObj = this.Root().Factory.CreateReportingUserSetting(ID, this, IsReadOnly);
			// Objects already valid or checked out keep their data instead of the row's.
			if (newObj != null && !newObj.IsValid && !newObj.IsCheckedout)
				newObj.Refresh(dr);
			try
			{
				// A bad or missing StampStatus skips status init silently.
				EObjectStatus stampStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				newObj.InitStatus(stampStatus, false);
				newObj.PostInitialize();
			}
			catch(Exception)
			{}
			return newObj;
		}

		/// <summary>
		/// The Add-Method to add a new ProjectOrModelUserSetting to this collection. A new and unic ID is generated..
		/// </summary>
		/// <returns>the new ProjectOrModelUserSetting</returns>
		public ReportingUserSetting Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// The Add-Method to add a new ProjectOrModelUserSetting to this collection. The given ID is used for the new object.
		/// </summary>
		/// <returns>the new ProjectOrModelUserSetting</returns>
		public ReportingUserSetting Add(Guid id)
		{
			OnAccess();
			ReportingUserSetting newentry = null;
			if (!IsReadOnly)
			{
				ReportingUserSetting newObj = this.Root().Factory.CreateReportingUserSetting(id, this, IsReadOnly);
				if (newObj != null)
				{
					newObj.InitStatus(EObjectStatus.New, true);
                    // The owning reporting object's ID is stored as the link, so m_Parent must be
                    // set for Add to work.
                    newObj.IDProjectOrModel = m_Parent.Identification(); // <= Reporting item
					newObj.PostInitialize();
					AddMemberToCollection(newObj); 
					newentry = newObj;
				}
			}
			else
				throw new CollectionIsReadOnlyException(this.ObjectType());
			return newentry;
		}
	}
}
