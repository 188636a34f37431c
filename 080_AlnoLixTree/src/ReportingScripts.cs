using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of ReportingScript.
	/// </summary>
	public class ReportingScripts : DataCollectionBase
	{
		/// <summary>
		/// Implement a generic enumerator for collection.
		/// </summary>
		public class ReportingScriptsEnumerator
		{
			private IEnumerator baseEnumerator;
			/// <summary>
			/// Constructor IEnumerator baseEnum.
			/// </summary>
			/// <param name="baseEnum">The original enumerator object.</param>
			public ReportingScriptsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			/// <summary>
			/// Check if it exist next object.
			/// </summary>
			/// <returns>If does not exist next object, return false.</returns>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Return current value.
			/// </summary>
			public ReportingScript Current
			{
				get
				{
					DictionaryEntry de = (DictionaryEntry)this.baseEnumerator.Current;
					return (ReportingScript)de.Value;
				}
			}
			/// <summary>
			/// Move pointer to start position.
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}

		#region Checkout/Constructor
		/// <summary>
		/// Constructor of ReportingScripts. It is internal so client cannot create it directly.
		/// However, because of Java, we have to expose it.
		/// </summary>
		/// <param name="Parent">Parent object.</param>
		/// <param name="ReadOnly">ReadOnly</param>
		protected internal ReportingScripts(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion
		#region Properties
		/// <summary>
		/// Get ReportingScript with id.
		/// </summary>
		/// <param name="key">ID of ReportingScript.</param>
		public ReportingScript this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// A missing key gives null unless the root sets IndexerThrowsException, in which
				// case it throws.
				Object o = m_diction[key];
				if (o == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ReportingScript)o;
			}
		}
		/// <summary>
		/// Get ReportingScript with specified index.
		/// </summary>
		/// <param name="Index">Index of ReportingScript in collection.</param>
		/// <returns>DataObject.</returns>
		public ReportingScript this[int Index]
		{
			get
			{
				int i = -1;
				ReportingScript o = null;
				// Without an order list, position follows enumeration order, which a hash-based
				// dictionary does not guarantee.
				if (m_orderlist == null)
				{
					ReportingScriptsEnumerator it = GetEnumerator();
					while(it.MoveNext())
					{
						i++;
						o = it.Current;
						if (i == Index)
							return o;						
					}
				}
				else
				{
					// When the index is past the known order, members not yet listed are appended
					// in enumeration order, so the index stays stable for those already placed.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = (DataObjectBase)de.Value;
							Guid gid = dob.Identification();
							if (!m_orderlist.ContainsValue(gid))
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid gid = m_orderlist[Index];
						// The lookup goes through the Guid indexer, so a member that has since
						// been removed can throw or return null.
						return this[gid];
					}
				}
				return null;
			}
		}

		/// <summary>
		/// Get enumerator of all reporting scripts.
		/// </summary>
		/// <returns>Enumerator of all reporting scripts.</returns>
		public ReportingScriptsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingScriptsEnumerator(base.GetEnumerator());
		}
		#endregion
		#region Operations
		/// <summary>
		/// Rummage Trashcan for removed objects.
		/// </summary>
		/// <returns>Return collection for removed ReportingScripts.</returns>
		public ReportingScripts RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The temporary collection has no parent, is read-only and is marked as trash, so
			// Refresh loads removed objects using the same where clause.
			ReportingScripts members = new ReportingScripts(null, true);
			members.m_isTrash = true;
			members.Root(this.Root());
			members.m_WhereClause = m_WhereClause;
			foreach(object o in m_trashcan)
			{
				DictionaryEntry de = (DictionaryEntry)o;
				ReportingScript c = (ReportingScript)de.Value;
				if (c != null) members.m_diction.Add(c.Identification(), c);
			}
			// The server is queried only when the local trashcan holds nothing; a failure is
			// logged, not thrown.
			if (members.Count == 0)
			{
				try
				{
					members.Refresh(true); // refresh to get from server
					foreach(DataObjectBase dob in members)
						m_trashcan[dob.Identification()] = dob;
				}
				catch(Exception e)
				{
					LOG.WriteError(e);
				}
			}
			// An empty result is returned as null, not as an empty collection.
			if (members.Count == 0)
				return null;
			return members;
		}
		#endregion
		#region Common Implementation
		/// <summary>
		/// Get ReportingScript with specified member name.
		/// </summary>
		/// <param name="memberName">MemberName.</param>
		public ReportingScript this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ReportingScript o = Name(memberName);
				if (o == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return o;
			}
		}
		/// <summary>
		/// Check if the name exists in collection.
		/// </summary>
		/// <returns>
		/// Return True if exist, else it return false.
		/// </returns>
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}

		/// <summary>
		/// Get ReportingScript with specified member string.
		/// </summary>
		/// <param name="membername">Name.</param>
		/// <returns>DataObject.</returns>
		private ReportingScript Name(string membername)
		{
			// The comparison is case-insensitive through ToUpper, which uses the current culture,
			// and the first match wins.
			if (membername == null) return null;
			ReportingScript o = null;
			ReportingScriptsEnumerator it = GetEnumerator();
			while(it.MoveNext())
			{
				o = it.Current;
				if (o != null && o.Name != null && o.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return o;
				}
			}
			return null;
		}

		/// <summary>
		/// Get object type.
		/// </summary>
		/// <returns>Object type, here is "ReportingScript".</returns>
		public override string ObjectType()
		{
			return "ReportingScript"; 
		}

		/// <summary>
		/// Get identification column name.
		/// </summary>
		/// <returns>Identification column name.</returns>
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
		#endregion // Common Implementation

        #region Additional Implementation
		/// <summary>
		/// Return direct parent object.
		/// </summary>
		internal Reporting Parent
		{
			get
			{
				return (Reporting)m_Parent;
			}
		}
		/// <summary>
		/// Create member with given DataRow.
		/// Attention: you can call this method only you are construct collection with sql contains table name
		/// override my name base on this implementation)
		/// </summary>
		/// <param name="dr">DataRow.</param>
		/// <returns>Returns custom member.</returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold a valid GUID string, or the Guid constructor throws.
			Guid gid = new Guid(dr[IdentificationColumn()].ToString());
			ReportingScript o = this.Root().Factory.CreateReportingScript(gid, this, this.IsReadOnly);
			if (o != null)
			{
				// An object that is already valid or checked out keeps its in-memory state instead
				// of taking the row's values.
				if (!o.IsValid && !o.IsCheckedout)
				{
					o.Refresh(dr);
				}
			}

			try
			{
				// Rows without a StampStatus column, or with a null object, fall into the empty
				// catch, so status initialisation is skipped silently.
				EObjectStatus objstatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				o.InitStatus(objstatus, false);
				o.PostInitialize();
			}
			catch(Exception)
			{}
			return o;
		}
		#endregion // Creation
		
		#region Overload methods


		/// <summary>
		/// Add a new ReportingScript object into collection.
		/// </summary>
		/// <returns>Returns ReportingScript if success, else return null.</returns>
		public ReportingScript Add()
		{
			return Add(Guid.NewGuid());
		}
		
		/// <summary>
		/// Add a new ReportingScript object of ID into collection.
		/// </summary>
		/// <returns>Returns ReportingScript if success, else return null.</returns>
		public ReportingScript Add(Guid id)
		{
			OnAccess();
			ReportingScript obj = null;
			if (!IsReadOnly)
			{
				ReportingScript o = this.Root().Factory.CreateReportingScript(id, this, this.IsReadOnly);
				if (o!= null)
				{
					// The status is set before IDReporting is assigned, so the assignment happens
					// on an object already in the New state.
					o.InitStatus(EObjectStatus.New, true);					
					o.IDReporting = m_Parent.Identification();
					o.PostInitialize();					
					AddMemberToCollection(o);
					obj = o;
				}				
			}
			else
			{
				// A read-only collection throws instead of returning null.
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}
		#endregion
	}// ReportingScripts
}
