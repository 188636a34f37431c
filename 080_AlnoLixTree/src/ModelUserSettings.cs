namespace AlnoLix.Tree
{
	/// <summary>
	/// ModelUserSettings Collection.
	/// </summary>
	public class ModelUserSettings : DataCollectionBase
	{
		/// <summary>
		/// Constructor to be called within a script
		/// </summary>
		/// <param name="Parent">Parent Collection which must be a ModelObject</param>
		/// <param name="ReadOnly">ReadOnly flag</param>
		protected internal ModelUserSettings(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		/// <summary>Gets the element with the specified key. </summary>
		public ModelUserSetting this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// A missing key gives null unless the Root is set to make the indexer throw.
				object obj = m_diction[key];
				if (obj == null && Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ModelUserSetting)obj;
			}
	    }

		/// <summary>Gets the element with the specified key. </summary>
		public ModelUserSetting this[int Index]
		{
			get
			{
				// Without an order list this is a linear scan in dictionary order, so the index is
				// stable only while the contents do not change.
				int ctr = -1;
				ModelUserSetting retObj = null;
				// no sort, it could be random select
				if (m_orderlist == null)
				{	
					foreach(ModelUserSetting retObjetct in this)
					{
						ctr++;
						if (ctr == Index) return retObjetct;
					}
				}
				else   // use sortkeys
				{
					// When the index is past the known order, every entry not yet listed is
					// appended at the end, so entries added later keep the order they are found
					// in.
					if (Index >= m_orderlist.Count)
					{
					    // complete order // not so efficient design but more secure
						foreach (System.Collections.DictionaryEntry de in m_diction)
							{
								DataObjectBase obj = (DataObjectBase)de.Value;
								System.Guid id = obj.Identification();
								if (!m_orderlist.ContainsValue(id)) m_orderlist.Add(m_orderlist.Count, obj.Identification());
							}
					}
					if (Index < m_orderlist.Count)
					{
						System.Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}

		/// <summary>
		///	Supports a simple iteration over a ModelUserSettings.
		/// </summary>
		public ModelUserSettingsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelUserSettingsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Returns deleted settings as a separate read-only collection with the same filter, or
		/// null when there are none.
		/// </summary>
		public ModelUserSettings RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ModelUserSettings newcoll = new ModelUserSettings (null, true);
			newcoll.m_isTrash = true;
			newcoll.Root (Root());
			newcoll.m_WhereClause = m_WhereClause;
			foreach (System.Collections.DictionaryEntry entry in m_trashcan) 
			{
				ModelUserSetting obj = (ModelUserSetting)entry.Value;
				if (obj != null) newcoll.m_diction.Add (obj.Identification(), obj);
			}
			// The database is queried only when the in-memory trashcan is empty, and whatever is
			// found is cached into it for later calls.
			if (newcoll.Count == 0)
			{
				try
				{
					newcoll.Refresh(true);
					foreach (DataObjectBase obj in newcoll) m_trashcan[obj.Identification()] = obj;
				}
				catch (System.Exception e)
				{
					// A failed load is only logged, so the caller gets null just as it would for
					// an empty trashcan.
					Tools.Log.LOG.WriteError(e);
				}
			}
			if (newcoll.Count == 0) return null; else return newcoll;
		}

		#region object type string
		public override string ObjectType()
		{
			return "ProjectOrModelUserSetting";
		}
		#endregion

		#region actually not used but needed by base class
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

		#region Collection Access
		/// <summary>Returns the parent table object. </summary>
		internal new Model Parent { get {return (Model)m_Parent;}}
		#endregion

		#region base member override
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			//internal use only
			//creates and initializes a new member
			System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
			ModelUserSetting retval = this.Root().Factory.CreateModelUserSetting(id,this,this.IsReadOnly); 
			if (retval != null && !retval.IsValid && !retval.IsCheckedout)  retval.Refresh(dr);
            try
            {
                // Rows without a StampStatus column, or with a value that cannot be converted, end
                // up in the empty catch. In that case the object is returned without InitStatus or
                // PostInitialize.
                AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
                retval.InitStatus(status, false);
                retval.PostInitialize();
            }
            catch (System.Exception)
            {
            }
			return retval;
		}
		#endregion		

		#region userstuff
		/// <summary>Creates a new member and adds it to the collection.</summary>
		/// <returns>Returns the new object.</returns>
		public ModelUserSetting Add()
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>Creates a new member with the given id and adds it to the collection.</summary>
		/// <param name="id">System.Guid ID of the new object.</param>
		/// <returns>Returns the new object.</returns>
		public ModelUserSetting Add(System.Guid id)
		{
			OnAccess();
			ModelUserSetting retval=null;
			if (!IsReadOnly)
			{
				ModelUserSetting obj = this.Root().Factory.CreateModelUserSetting(id,this,this.IsReadOnly); 
				if (obj != null)
				{
                    // The status is set before the parent link and PostInitialize are applied, and
                    // the object is added to the collection only after that.
                    obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					obj.IDProjectOrModel = m_Parent.Identification();
                    obj.PostInitialize();
					AddMemberToCollection(obj);
					retval = obj;
				}
			}
			else throw new CollectionIsReadOnlyException(ObjectType());
			return retval;
		}


		#endregion

		#region Enumerator
		/// Not IEnumerable object, same as slow Dictionary.Enumerator but with sorting support for any object
		public class ModelUserSettingsEnumerator
		{
			private System.Collections.IEnumerator	baseEnumerator;
			public ModelUserSettingsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ModelUserSetting Current
			{
				get 
				{
					object obj = baseEnumerator.Current;
					return (ModelUserSetting)((System.Collections.DictionaryEntry)obj).Value;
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
