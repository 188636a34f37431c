using System;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Base class of every data object of the tree: one row of the object type's table, with
	/// workflow status (new, checked out, deleted), change tracking, lazy refresh from the
	/// database and Checkout / Update / Checkin.
	/// </summary>
	public abstract partial class DataObjectBase : ITreeBase
	{
		/// <summary>
		/// Marks the column names in where clauses of the collections; the data provider puts the
		/// table in its place.
		/// </summary>
		protected internal const string WC_PREFIX = "@@";

		internal DataCollectionBase m_Parent;
		private Root m_Root;
		private readonly bool m_ReadOnly;
		private EObjectStatus m_Status = EObjectStatus.Confirmed;
		private bool m_IsValid;
		private bool m_Changed;
		private bool m_Initialized;
		private bool m_OutOfDate;
		private bool m_Refreshed;
		private bool m_LazyLoaded;
		private bool m_InDatabase;
		private int m_StampVersion;
		private DateTime m_StampTime;
		private string m_StampActor;

		/// <summary>The status flags under the names some object types use.</summary>
		[Flags]
		public enum StatusFlags
		{
			IsNew = EObjectStatus.New,
			IsDirty = EObjectStatus.New
		}

		protected internal DataObjectBase(DataCollectionBase Parent, bool ReadOnly)
		{
			m_Parent = Parent;
			m_ReadOnly = ReadOnly;
		}

		#region overridden by every object type
		public abstract Guid Identification();
		internal abstract void Identification(Guid ID);
		internal abstract string IdentificationColumn();
		public abstract string IdentificationName();
		public abstract string ObjectType();
		internal abstract bool IsSsoMember();
		internal abstract bool MultipleParentType();
		internal abstract void RefreshMember(DataRow dr);
		protected abstract void UpdateMember(DataTable dt, ref object[] arr);
		internal abstract StringCollection DataMembers();

		protected virtual bool MakeNameUnique() { return false; }
		internal virtual bool SupportLazyLoading() { return false; }
		protected virtual void UpdateMemberFinished() { }
		protected virtual void LoadLazy(DataRow dr, bool refresh) { }
		protected virtual void FreeUnchangedLazyProperties(bool recursive) { }
		protected virtual void RefreshCollections() { }
		internal virtual bool CheckoutEnabled() { return true; }

		internal virtual bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid && (IsCheckedout || IsNew))
				return Update(throwException);
			return true;
		}

		/// <summary>Resets the status; the members are reset by the object types.</summary>
		protected internal virtual void Clear()
		{
			m_IsValid = false;
			m_Changed = false;
			m_Status = EObjectStatus.Confirmed;
		}
		#endregion

		#region root
		public Root Root()
		{
			return m_Root;
		}

		internal void Root(Root root)
		{
			m_Root = root;
		}

		private DWDataProvider Data
		{
			get
			{
				DWDataProvider data = m_Root == null ? null : m_Root.Data;
				if (data == null)
					throw new NotLoggedInException();
				return data;
			}
		}
		#endregion

		#region status
		public bool IsReadOnly { get { return m_ReadOnly; } }
		public bool IsValid { get { return m_IsValid; } }
		public bool IsNew { get { return (m_Status & EObjectStatus.New) != 0; } }
		public bool IsCheckedout { get { return (m_Status & (EObjectStatus.CheckedOut | EObjectStatus.New)) != 0; } }
		public bool IsDeleted { get { return (m_Status & EObjectStatus.Deleted) != 0; } }

		/// <summary>Whether the stored row is checked out by another actor than this session's.</summary>
		public bool IsCheckedOutByOtherPerson
		{
			get
			{
				if (!m_InDatabase)
					return false;
				DataTable dt = Data.SelectObject(ObjectType(), IdentificationColumn(), Identification());
				if (dt.Rows.Count == 0)
					return false;
				DataRow row = dt.Rows[0];
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(row[DWDataProvider.STAMP_STATUS]);
				string actor = row[DWDataProvider.STAMP_ACTOR] is DBNull ? null : row[DWDataProvider.STAMP_ACTOR].ToString();
				return (status & EObjectStatus.CheckedOut) != 0 && !string.Equals(actor, Data.Actor, StringComparison.OrdinalIgnoreCase);
			}
		}
		public bool IsChanged { get { return m_Changed; } }
		public bool IsOutOfDate { get { return m_OutOfDate; } }
		public EObjectStatus Status { get { return m_Status; } }
		public int StampVersion { get { return m_StampVersion; } }
		public DateTime StampTime { get { return m_StampTime; } }
		public string StampActor { get { return m_StampActor; } }

		/// <summary>
		/// Sets the workflow status. Local is true for an object made in memory (Add), which is
		/// valid at once and written by its first Update.
		/// </summary>
		internal void InitStatus(EObjectStatus status, bool local = true)
		{
			m_Status = status & ~EObjectStatus.Initializing;
			if (local)
			{
				m_IsValid = true;
				m_InDatabase = false;
			}
			else
				m_InDatabase = true;
		}

		internal void InitStatus(StatusFlags status, bool local)
		{
			InitStatus((EObjectStatus)status, local);
		}

		/// <summary>Ends the initialization: from now on changes are tracked.</summary>
		internal void PostInitialize()
		{
			m_Initialized = true;
			m_Changed = IsNew;
		}

		protected void SetChanged()
		{
			if (m_Initialized)
				m_Changed = true;
		}

		/// <summary>
		/// Tests whether the object may be changed: it must be writable and new or checked out.
		/// </summary>
		protected internal bool CanChange(bool throwException = true)
		{
			if (!m_Initialized)
				return true;
			if (m_ReadOnly)
			{
				if (throwException)
					throw new CollectionIsReadOnlyException(ObjectType(), Identification());
				return false;
			}
			if (!IsCheckedout)
			{
				if (throwException)
					throw new MemberIsNotCheckedOutException(ObjectType(), Identification());
				return false;
			}
			return true;
		}

		internal bool LazyLoaded()
		{
			return SupportLazyLoading() && m_LazyLoaded;
		}

		internal void Refreshed()
		{
			m_Refreshed = true;
		}

		internal bool IsAvailableInDatabase()
		{
			bool ret = m_Refreshed || !m_InDatabase;
			m_Refreshed = false;
			return ret;
		}
		#endregion

		#region loading
		/// <summary>Loads the object from the database when it has not been loaded yet.</summary>
		protected void OnAccess()
		{
			if ((!m_IsValid || m_OutOfDate) && !IsNew && m_Root != null && m_Root.Data != null)
				Refresh(true);
		}

		public void ForceRefresh()
		{
			m_OutOfDate = true;
		}

		/// <summary>Takes the members and stamps from a row of the object type's table.</summary>
		internal void Refresh(DataRow dr)
		{
			RefreshMember(dr);
			RefreshStamps(dr);
			if (SupportLazyLoading())
			{
				LoadLazy(dr, true);
				// LoadLazy reads only into a valid object, so on the first load the lazy columns
				// stay unloaded until their first access or the next Update loads them.
				m_LazyLoaded = m_IsValid;
			}
			m_IsValid = true;
			m_OutOfDate = false;
			m_InDatabase = true;
		}

		private void RefreshStamps(DataRow dr)
		{
			DataColumnCollection cols = dr.Table.Columns;
			if (cols.Contains(DWDataProvider.STAMP_STATUS) && !(dr[DWDataProvider.STAMP_STATUS] is DBNull))
				m_Status = (EObjectStatus)Convert.ToInt32(dr[DWDataProvider.STAMP_STATUS]);
			if (cols.Contains(DWDataProvider.STAMP_VERSION) && !(dr[DWDataProvider.STAMP_VERSION] is DBNull))
				m_StampVersion = Convert.ToInt32(dr[DWDataProvider.STAMP_VERSION]);
			if (cols.Contains(DWDataProvider.STAMP_TIME) && !(dr[DWDataProvider.STAMP_TIME] is DBNull))
				m_StampTime = Convert.ToDateTime(dr[DWDataProvider.STAMP_TIME]);
			if (cols.Contains(DWDataProvider.STAMP_ACTOR) && !(dr[DWDataProvider.STAMP_ACTOR] is DBNull))
				m_StampActor = dr[DWDataProvider.STAMP_ACTOR].ToString();
		}

		/// <summary>Reads the object anew from the database.</summary>
		public bool Refresh(bool throwException)
		{
			try
			{
				if (IsNew)
					return true;
				DataTable dt = Data.SelectObject(ObjectType(), IdentificationColumn(), Identification());
				if (dt.Rows.Count == 0)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), Identification());
				Refresh(dt.Rows[0]);
				RefreshCollections();
				return true;
			}
			catch (Exception)
			{
				if (throwException)
					throw;
				return false;
			}
		}

		/// <summary>Loads the lazy properties of the object.</summary>
		internal void LoadLazyProperties(bool refresh)
		{
			if (refresh || !LazyLoaded())
				LoadLazyProperties();
		}

		internal void LoadLazyProperties()
		{
			if (!SupportLazyLoading() || IsNew)
				return;
			DataTable dt = Data.SelectObject(ObjectType(), IdentificationColumn(), Identification());
			if (dt.Rows.Count > 0)
			{
				LoadLazy(dt.Rows[0], false);
				m_LazyLoaded = true;
			}
		}

		internal void UnloadLazyProperties(bool recursive)
		{
			FreeUnchangedLazyProperties(recursive);
			m_LazyLoaded = false;
		}

		/// <summary>Opens a BLOB column of a row as a stream.</summary>
		protected Stream GetBlobStream(string table, string field, string idField, Guid id, BlobAccess access)
		{
			DataTable dt = Data.SelectObject(table, idField, id);
			byte[] data = (dt.Rows.Count > 0 && !(dt.Rows[0][field] is DBNull)) ? (byte[])dt.Rows[0][field] : new byte[0];
			return new MemoryStream(data, access != BlobAccess.Read);
		}
		#endregion

		#region workflow
		/// <summary>Checks the object out, so that it may be changed.</summary>
		public bool Checkout(bool throwException)
		{
			try
			{
				if (m_ReadOnly)
					throw new CollectionIsReadOnlyException(ObjectType(), Identification());
				if (IsCheckedout)
					return true;
				OnAccess();
				m_Status |= EObjectStatus.CheckedOut;
				Data.SetStatus(ObjectType(), IdentificationColumn(), Identification(), m_Status);
				return true;
			}
			catch (Exception)
			{
				if (throwException)
					throw;
				return false;
			}
		}

		public bool Checkout()
		{
			return Checkout(true);
		}

		/// <summary>Writes the object's row (new objects are inserted).</summary>
		public bool Update(bool throwException)
		{
			try
			{
				if (!IsCheckedout)
					throw new MemberIsNotCheckedOutException(ObjectType(), Identification());
				if (MakeNameUnique() && m_Parent != null)
				{
					foreach (System.Collections.DictionaryEntry de in m_Parent.m_diction)
					{
						DataObjectBase member = (DataObjectBase)de.Value;
						if (member != this && string.Equals(member.IdentificationName(), IdentificationName(), StringComparison.OrdinalIgnoreCase))
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Name, ObjectType(), Identification(), member.Identification());
					}
				}
				DataTable dt = Data.SelectSchema(ObjectType());
				object[] arr = new object[dt.Columns.Count];
				UpdateMember(dt, ref arr);
				int i = dt.Columns.IndexOf(DWDataProvider.STAMP_STATUS);
				if (i >= 0) arr[i] = (int)m_Status;
				i = dt.Columns.IndexOf(DWDataProvider.STAMP_VERSION);
				if (i >= 0) arr[i] = m_StampVersion;
				i = dt.Columns.IndexOf(DWDataProvider.STAMP_TIME);
				if (i >= 0) arr[i] = m_StampTime == DateTime.MinValue ? DateTime.Now : m_StampTime;
				i = dt.Columns.IndexOf(DWDataProvider.STAMP_ACTOR);
				if (i >= 0) arr[i] = Data.Actor;
				Data.WriteObject(ObjectType(), dt, arr, IdentificationColumn(), Identification());
				m_InDatabase = true;
				m_Changed = false;
				m_Root.Cache.ObjectTypeSetTime(ObjectType());
				UpdateMemberFinished();
				return true;
			}
			catch (Exception)
			{
				if (throwException)
					throw;
				return false;
			}
		}

		public bool Update()
		{
			return Update(true);
		}

		/// <summary>
		/// Writes the object and checks it in: the version is counted up and kept in the history;
		/// a deleted object leaves the repository.
		/// </summary>
		public bool Checkin(bool throwException)
		{
			try
			{
				if (!IsCheckedout)
					throw new MemberIsNotCheckedOutException(ObjectType(), Identification());
				if (!UpdateWithChildCollections(true, true))
					return false;
				if (!m_InDatabase && !Update(true))
					return false;
				m_StampVersion = Data.Checkin(ObjectType(), IdentificationColumn(), Identification());
				m_StampTime = DateTime.Now;
				m_StampActor = Data.Actor;
				if (IsDeleted)
				{
					if (m_Parent != null)
						m_Parent.m_trashcan.Remove(Identification());
					m_Status = EObjectStatus.Deleted;
				}
				else
					m_Status = EObjectStatus.Confirmed;
				m_Root.Cache.ObjectTypeSetTime(ObjectType());
				return true;
			}
			catch (Exception)
			{
				if (throwException)
					throw;
				return false;
			}
		}

		public bool Checkin()
		{
			return Checkin(true);
		}

		/// <summary>Delete that returns false instead of throwing when <paramref name="throwException"/> is false.</summary>
		public bool Delete(bool throwException)
		{
			try
			{
				return Delete();
			}
			catch (Exception)
			{
				if (throwException)
					throw;
				return false;
			}
		}

		/// <summary>Marks the object deleted; it goes to its collection's trashcan.</summary>
		public bool Delete()
		{
			if (IsDeleted)
				throw new MemberAlreadyDeletedException(ObjectType(), Identification());
			CanChange(true);
			if (IsNew && !m_InDatabase)
			{
				if (m_Parent != null)
					m_Parent.m_diction.Remove(Identification());
				return true;
			}
			m_Status |= EObjectStatus.Deleted;
			Data.SetStatus(ObjectType(), IdentificationColumn(), Identification(), m_Status);
			if (m_Parent != null)
				m_Parent.Terminate(Identification(), false);
			return true;
		}

		/// <summary>Undelete that returns false instead of throwing when <paramref name="throwException"/> is false.</summary>
		public bool Undelete(bool throwException)
		{
			try
			{
				return Undelete();
			}
			catch (Exception)
			{
				if (throwException)
					throw;
				return false;
			}
		}

		/// <summary>Takes a deleted, not yet checked in object back out of the trashcan.</summary>
		public bool Undelete()
		{
			if (!IsDeleted)
				return false;
			m_Status &= ~EObjectStatus.Deleted;
			Data.SetStatus(ObjectType(), IdentificationColumn(), Identification(), m_Status);
			if (m_Parent != null)
				m_Parent.Undelete(Identification());
			return true;
		}
		#endregion
	}
}
