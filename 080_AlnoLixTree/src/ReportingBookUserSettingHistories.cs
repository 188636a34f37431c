using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerLibrary.Session;
using AlnoLix.ServerAPI.Database;


#region Namespace Tree

namespace AlnoLix.Tree
{
	/// <summary>
	/// This holds the saved revisions of one parent object, keyed by version number.
	/// </summary>
	public class ReportingBookUserSettingHistories : DictionaryBase
	{
		private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// Creates a new ReportingBookUserSettingHistory collection object.
		/// </summary>
		internal ReportingBookUserSettingHistories()
		{
			// The collection is reached through its own IDictionary interface, so adds and lookups
			// land in the inherited store.
			this.m_diction = this;
		}


		#region Methods

		public bool Contains(Int64 key)
		{
			return this.m_diction.Contains(key);
		}

		/// <summary>
		/// This hides the inherited Clear and does nothing, so loaded revisions stay in place.
		/// </summary>
		public new void Clear()
		{
		}

		/// <summary>
		/// A null parent keeps the parent set earlier, so a later Init can pass only the root.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
				m_Parent = Parent;
			this.InitializeCollection();
		}


		/// <summary>
		/// Initializes the collection from database.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Revisions load only while the collection is empty, so a repeated Init does not read
			// or add them twice.
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			return false;
		}


		/// <summary>
		/// Runs the read procedure in the database and fills the collection with objects.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// The parent's ID is passed as upper-case text, together with the parent's object
				// type.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					ReportingBookUserSettingHistory tmpObj = CreateMember(dr);
					if (tmpObj != null)
					{
						this.AddMemberToCollection(tmpObj);
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		internal void AddMemberToCollection(ReportingBookUserSettingHistory Obj)
		{
			// Revisions are keyed by StampVersion. Two rows with the same version make Add throw.
			m_diction.Add(Obj.StampVersion, Obj);
		}


		/// <summary>
		/// Returns the history object at the specified position.
		/// </summary>
		/// <param name="index">The index for the item.</param>
		public ReportingBookUserSettingHistory this[int index]
		{
			get
			{
				// Starting at -1 means the first revision visited has position 0. Positions follow
				// the dictionary's enumeration order, not the version order.
				int i = -1;
				ReportingBookUserSettingHistory currentObject = null;
				for (ReportingBookUserSettingHistoriesEnumerator Enum = this.GetEnumerator(); Enum.MoveNext(); )
				{
					i = i + 1;
					currentObject = Enum.Current;
					if (i == index)
					{
						return currentObject;
					}
				}
				// Negative or too-large positions return null.
				return null;
			}
		}

		/// <summary>
		/// Gets an enumerator for this collection.
		/// </summary>
		private ReportingBookUserSettingHistoriesEnumerator GetEnumerator()
		{
			return new ReportingBookUserSettingHistoriesEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Returns the object, having the specified time stamp, from the collection.
		/// </summary>
		/// <param name="Index">The time stamp of the object.</param>
		public ReportingBookUserSettingHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}

		/// <summary>
		/// Returns the object, having the specified time stamp, from the collection.
		/// </summary>
		/// <param name="TimeStamp">The time stamp of the object.</param>
		private ReportingBookUserSettingHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingBookUserSettingHistory currentObject = null;

			for (ReportingBookUserSettingHistoriesEnumerator Enum = this.GetEnumerator(); Enum.MoveNext(); )
			{
				currentObject = Enum.Current;
				if (currentObject != null)
				{
					// The stamp must match exactly, down to the tick. A nearby time returns null.
					if (currentObject.StampTime.Equals(TimeStamp))
					{
						return currentObject;
					}
				}
			}
			return null;
		}


		/// <summary>
		/// Returns a specific revision by the revision number.
		/// </summary>
		/// <param name="Version">Revision number to find.</param>
		public ReportingBookUserSettingHistory GetHistoryByVersion(int Version)
		{
			ReportingBookUserSettingHistory currentHistory = null;

			// This is a linear scan that returns null when no revision has the given version.
			for (ReportingBookUserSettingHistoriesEnumerator Enum = this.GetEnumerator(); Enum.MoveNext(); )
			{
				currentHistory = Enum.Current;
				if (currentHistory.StampVersion == Version)
				{
					return currentHistory;
				}
			}
			return null;
		}


		/// <summary>
		/// Creating a member object according to a data row.
		/// </summary>
		/// <param name="dr">Data row for the new object.</param>
		protected internal ReportingBookUserSettingHistory CreateMember(DataRow dr)
		{
			// The factory builds the object from the root and parent. The row supplies only stamp
			// data.
			ReportingBookUserSettingHistory tmpObj = m_Root.Factory.CreateReportingBookUserSettingHistory(m_Root, m_Parent);
			if (tmpObj != null)
			{
				tmpObj.RefreshStamp(dr);
			}
			return tmpObj;
		}

		#endregion Methods
		#region Enumerator

		/// <summary>
		/// A type safe enumerator.
		/// </summary>
		public class ReportingBookUserSettingHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ReportingBookUserSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}


			/// <summary>
			/// Moves to the next element inside the collection. Returns false on EOC.
			/// </summary>
			/// <returns>Returns false on EOC</returns>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Returns the current object.
			/// </summary>
			public ReportingBookUserSettingHistory Current
			{
				get
				{
					object temp = baseEnumerator.Current;
					return (ReportingBookUserSettingHistory)((DictionaryEntry)temp).Value;
				}
			}

			/// <summary>
			/// Resets the enumerator to the beginning of the collection.
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
		#endregion Enumerator
	}
}
#endregion Namespace Tree
