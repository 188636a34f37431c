namespace AlnoLix.Tree
{
	using System;
	using System.Collections;
	using System.Data;

	/// <summary>
	///   Represents the container that holds the instances of class [ObjectType]
	/// </summary>
	public class ProjectVariableValues : DataCollectionBase
	{
		#region "Constructor"

		/// <summary>
		///   Initializes a new instance of the <b>ProjectVariableValues</b>.
		/// </summary>
		/// <param name="Parent">
		///   should be kept null.
		/// </param>
		/// <param name="ReadOnly">
		///   whether the collection is read only.
		/// </param>
		protected internal ProjectVariableValues(DataObjectBase Parent, bool ReadOnly) : 
				base(Parent, ReadOnly)
		{
		}
		#endregion

		#region "Properties"

		/// <summary>
		///   Overloads indexer.
		/// </summary>
		public ProjectVariableValue this[Guid key]
		{
			get
			{
				#region "IndexerBody"
				CheckTimeStamp();
				OnAccess();
				// The timestamp check and OnAccess run before the lookup so a stale collection is
				// reloaded before the key is looked up.
				object o = this.m_diction[key];
				if ((o == null) && (this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return ((ProjectVariableValue)(o));
				#endregion
			}
		}

		/// <summary>
		///   Overloads indexer.
		/// </summary>
		public ProjectVariableValue this[int Index]
		{
			get
			{
				#region "OrderedIndexes"
				int i = -1;
				ProjectVariableValue current = null;
				// Without an order list the position is the enumeration order of the dictionary,
				// which is not guaranteed to be stable between reloads.
				if ((this.m_orderlist == null))
				{
					foreach (ProjectVariableValue member in this)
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
		public ProjectVariableValuesEnumerator GetEnumerator()
		{
			#region "GetEnumeratorCode"
			CheckTimeStamp();
			OnAccess();
			return new ProjectVariableValuesEnumerator(base.GetEnumerator());
			#endregion
		}

		/// <summary>
		///   Returns a collection which contains deleted
		///   instances of class [ObjectType].
		/// </summary>
		public ProjectVariableValues RummageTrashcan()
		{
			#region "Trashcan"
			CheckTimeStamp();
			OnAccess();
			// The trash collection is read only and shares the root and filter of this collection,
			// so it loads deleted rows for the same scope.
			ProjectVariableValues tcoll = new ProjectVariableValues(null, true);
			tcoll.m_isTrash = true;
			tcoll.Root(this.Root());
			tcoll.m_WhereClause = m_WhereClause;

			foreach (object obj in this.m_trashcan)
			{
				ProjectVariableValue fobj = ((ProjectVariableValue)(((DictionaryEntry)(obj)).Value));
				if ((fobj != null))
				{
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
		#endregion

		#region "Overrides"

		/// <summary>
		///   Returns the member class name (ProjectVariableValue).
		/// </summary>
		public override string ObjectType()
		{
			return "ProjectVariableValue";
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
			// Values support checkout, which is why CreateMember leaves checked-out members
			// unrefreshed.
			return true;
		}

		/// <summary>
		///   This function creates a new instance of the class and fills that by a datarow belongs to instances of the class. Then adds this instance to the collection.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			#region "CreateMemberCode"
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			ProjectVariableValue obj = this.Root().Factory.CreateProjectVariableValue(id, this, IsReadOnly);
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
				// The status is read from the row's StampStatus column; a missing or null value
				// throws and is swallowed below, skipping InitStatus and PostInitialize.
				AlnoLix.ServerAPI.Database.EObjectStatus status = ((AlnoLix.ServerAPI.Database.EObjectStatus)(System.Convert.ToInt32(dr["StampStatus"])));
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
		public ProjectVariableValue Add()
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		///   Creates a new instance of [ObjectType] and adds it to the container.
		/// </summary>
		public ProjectVariableValue Add(System.Guid id)
		{
			OnAccess();
			ProjectVariableValue obj = null;
			if ((!(IsReadOnly)))
			{
				ProjectVariableValue o = this.Root().Factory.CreateProjectVariableValue(id, this, IsReadOnly);
				#region "InitializeNewObject"
				if ((o != null))
				{
					o.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// Only when the collection hangs under a ProjectVariable is the new value
					// linked to it; otherwise the link stays unset.
					if ((m_Parent is ProjectVariable))
					{
						o.ProjectVariable = ((ProjectVariable)(this.m_Parent));
					}
					// The parent link is set before PostInitialize so initialisation sees the
					// owning variable.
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
		///   This class exemerates the instances of class <b>ProjectVariableValues</b>.
		/// </summary>
		public class ProjectVariableValuesEnumerator
		{

			private IEnumerator baseEnumerator;

			public ProjectVariableValuesEnumerator(IEnumerator baseEnum)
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
			public ProjectVariableValue Current
			{
				get
				{
					object obj = this.baseEnumerator.Current;
					return (ProjectVariableValue)((DictionaryEntry)obj).Value;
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
	} // end of ProjectVariableValues
} // end of package namespace
