namespace AlnoLix.Tree
{
	using System;
	using System.Collections;
	using System.Data;

	/// <summary>
	///   Represents the container that holds the instances of class [ObjectType]
	/// </summary>
	public class ReportingFolderTypes : DataCollectionBase
	{
		#region "Constructor"

		/// <summary>
		///   Initializes a new instance of the <b>ReportingFolderTypes</b>.
		/// </summary>
		/// <param name="Parent">
		///   should be kept null.
		/// </param>
		/// <param name="ReadOnly">
		///   whether the collection is read only.
		/// </param>
		protected internal ReportingFolderTypes(DataObjectBase Parent, bool ReadOnly) : 
				base(Parent, ReadOnly)
		{
		}
		#endregion

		#region "Properties"

		/// <summary>
		///   Overloads indexer.
		/// </summary>
		public ReportingFolderType this[Guid key]
		{
			get
			{
				#region "IndexerBody"
				// The timestamp check and OnAccess run before the lookup so a stale collection is
				// reloaded before the key is looked up.
				CheckTimeStamp();
				OnAccess();
				object o = this.m_diction[key];
				// A missing key returns null unless the root is set to throw, so callers must
				// handle both behaviours.
				if ((o == null) && (this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return ((ReportingFolderType)(o));
				#endregion
			}
		}

		/// <summary>
		///   Overloads indexer.
		/// </summary>
		public ReportingFolderType this[int Index]
		{
			get
			{
				#region "OrderedIndexes"
				int i = -1;
				ReportingFolderType current = null;
				// Without an order list the position is the enumeration order of the dictionary,
				// which is not guaranteed to be stable between reloads.
				if ((this.m_orderlist == null))
				{
					foreach (ReportingFolderType member in this)
					{
						i = (i + 1);
						current = member;
						if ((i == Index))
						{
							return current;
						}
					}
				}
				else
				{
					// Members added since the order list was built are appended at the end, so an
					// index past the known count can still resolve once they are listed.
					if ((Index >= this.m_orderlist.Count))
					{
						foreach (DictionaryEntry elem in this.m_diction)
						{
							DataObjectBase obj = ((DataObjectBase)(elem.Value));
							Guid id = obj.Identification();
							if (!this.m_orderlist.ContainsValue(id))
							{
								// The new position is the current count, so appended members get
								// consecutive indexes such as 3, 4, 5 after three known entries.
								this.m_orderlist.Add(this.m_orderlist.Count, obj.Identification());
							}
						}
					}
					Guid key;
					if ((Index < this.m_orderlist.Count))
					{
						key = this.m_orderlist[Index];
						return this[key];
					}
				}
				// Out-of-range or negative indexes return null rather than throwing.
				return null;
				#endregion
			}
		}

		/// <summary>
		///   Overloads method GetEnumerator
		/// </summary>
		public ReportingFolderTypesEnumerator GetEnumerator()
		{
			#region "GetEnumeratorCode"
			CheckTimeStamp();
			OnAccess();
			return new ReportingFolderTypesEnumerator(base.GetEnumerator());
			#endregion
		}

		/// <summary>
		///   Returns a collection which contains deleted
		///   instances of class [ObjectType].
		/// </summary>
		public ReportingFolderTypes RummageTrashcan()
		{
			#region "Trashcan"
			CheckTimeStamp();
			OnAccess();
			// The trash collection is read only and shares the root and filter of this collection,
			// so it loads deleted rows for the same scope.
			ReportingFolderTypes tcoll = new ReportingFolderTypes(null, true);
			tcoll.m_isTrash = true;
			tcoll.Root(this.Root());
			tcoll.m_WhereClause = m_WhereClause;

			foreach (object obj in this.m_trashcan)
			{
				ReportingFolderType fobj = ((ReportingFolderType)(((DictionaryEntry)(obj)).Value));
				if ((fobj != null))
				{
					// Members already held in the in-memory trash are used first; the database is
					// queried only when none are held.
					tcoll.m_diction.Add(fobj.Identification(), fobj);
				}
			}
			if ((tcoll.Count == 0))
			{
				try
				{
					tcoll.Refresh(true);
					foreach (DataObjectBase member in tcoll)
					{
						this.m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception ex)
				{
					// A failed trash load is logged and swallowed, which leaves the result empty
					// and makes the method return null.
					Tools.Log.LOG.WriteError(ex, new string[0]);
				}
			}
			if ((tcoll.Count == 0))
			{
				// An empty trash gives null, not an empty collection.
				return null;
			}
			return tcoll;
			#endregion
		}
		public ReportingFolderType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// Name matching is a linear scan over all members.
				ReportingFolderType FoundObj = Name(memberName);
				if (((FoundObj == null) && this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}
				return FoundObj;

			}
		}

		/// <summary>
		///   Returns whether the specified value belongs to any instance of the class.
		/// </summary>
		/// <remarks>
		///   this method refers to the Name property.
		/// </remarks>
		/// <param name="name">
		///   a string value
		/// </param>
		public bool ContainsName(string name)
		{
			return !((this.Name(name) == null));
		}

		private ReportingFolderType Name(string membername)
		{
			// A null name never matches, so ContainsName(null) is false.
			if ((membername == null))
			{
				return null;
			}
			ReportingFolderType obj = null;
			foreach (ReportingFolderType member in this)
			{
				obj = member;
				// The comparison upper-cases both sides with the current culture, so matching is
				// case-insensitive and returns the first member found.
				if (((obj != null) 
							&& ((obj.Name != null) 
							&& obj.Name.ToUpper().Equals(membername.ToUpper()))))
				{
					return obj;
				}
			}
			return null;
		}

		public ReportingFolderType this[EReportingFolderType enumKey]
		{
			get
			{
				// The enum value is mapped to a fixed ID and then goes through the Guid indexer,
				// with its missing-member handling.
				Guid id = ReportingFolderType.GetEnumID(enumKey);
				return this[id];
			}
		}
		#endregion

		#region "Overrides"

		/// <summary>
		///   Returns the member class name (ReportingFolderType).
		/// </summary>
		public override string ObjectType()
		{
			return "ReportingFolderType";
		}

		/// <summary>
		///   This property indicates the name of the identification column in database table.
		/// </summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		///   Whether the members of this collection are of single SSO type or not.
		/// </summary>
		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <summary>
		///   Determines whether multiple instance of the class can have the same parents or not.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		///   Determines whether the the class support checkout or not.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return false;
		}

		/// <summary>
		///   This function creates a new instance of the class and fills that by a datarow belongs to instances of the class. Then adds this instance to the collection.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			#region "CreateMemberCode"
			// The ID column is parsed from its string form; a null or malformed value throws here
			// before any member is created.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			ReportingFolderType obj = this.Root().Factory.CreateReportingFolderType(id, this, IsReadOnly);
			// A member that is already valid or checked out keeps its in-memory state instead of
			// being overwritten by the row.
			if (((obj != null) 
						&& ((obj.IsValid == false) 
						&& (obj.IsCheckedout == false))))
			{
				obj.Refresh(dr);
			}
			try
			{
				// Folder types always start with status zero because this table's rows carry no
				// stamp status.
				AlnoLix.ServerAPI.Database.EObjectStatus status = 0;
				// Errors from status setup are swallowed, so the member is still returned even if
				// initialisation failed.
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch (Exception)
			{
			}
			return obj;
			#endregion
		}
		#endregion

		#region "Method"

		/// <summary>
		///   Creates a new instance of [ObjectType] and adds it to the container.
		/// </summary>
		public ReportingFolderType Add()
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		///   Creates a new instance of [ObjectType] and adds it to the container.
		/// </summary>
		public ReportingFolderType Add(System.Guid id)
		{
			OnAccess();
			ReportingFolderType obj = null;
			// Adding to a read-only collection throws rather than returning null.
			if ((!(IsReadOnly)))
			{
				ReportingFolderType o = this.Root().Factory.CreateReportingFolderType(id, this, IsReadOnly);
				#region "InitializeNewObject"
				if ((o != null))
				{
					// New members are marked new before PostInitialize so any defaults it sets
					// apply to an unsaved object.
					o.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					o.PostInitialize();
					AddMemberToCollection(o);
					obj = o;
				}
				#endregion
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return obj;
		}
		#endregion

		/// <summary>
		///   This class exemerates the instances of class <b>ReportingFolderTypes</b>.
		/// </summary>
		public class ReportingFolderTypesEnumerator
		{

			private IEnumerator baseEnumerator;

			public ReportingFolderTypesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves to the next instance contained in collection.
			/// </summary>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Returns the current instance of the collection.
			/// </summary>
			public ReportingFolderType Current
			{
				get
				{
					object obj = this.baseEnumerator.Current;
					// Each item of the base enumerator is a DictionaryEntry whose value is the
					// member.
					return (ReportingFolderType)((DictionaryEntry)obj).Value;
				}
			}

			/// <summary>
			/// Resets the position of enumerator to the first instance.
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	} // end of ReportingFolderTypes
} // end of package namespace
