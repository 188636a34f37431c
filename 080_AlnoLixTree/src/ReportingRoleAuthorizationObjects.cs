/*
 * A GUID-keyed collection of role authorization objects supports lookup by key and by position,
 * enumeration, a trash view, creation from data rows and adding new members. Key lookup and
 * enumeration first call CheckTimeStamp and OnAccess. The positional indexer walks the enumerator
 * when there is no m_orderlist, and otherwise maps positions through that list.
 */
namespace AlnoLix.Tree {
	/// <remarks/>
	public class ReportingRoleAuthorizationObjects:DataCollectionBase {
		protected internal ReportingRoleAuthorizationObjects(DataObjectBase Parent,bool ReadOnly):base(Parent,ReadOnly) {}

		/// <remarks/>
		public ReportingRoleAuthorizationObject this[System.Guid key] {
			get {

				CheckTimeStamp();
				OnAccess();

				object value = m_diction[key];
				// A missing key gives null unless the root's IndexerThrowsException is set, in
				// which case the lookup throws.
				if (value == null && this.Root().IndexerThrowsException) {
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(),key);
				}
				return (ReportingRoleAuthorizationObject) value;
			}
		}

		/// <remarks/>
		/// <summary>Provides index-based access as an alternative to the standard Hashtable access.
		/// ( WARNING: The Index will always change when you add/remove items so be sure to call this Index after every Add()/Remove() )
		/// </summary>
		public ReportingRoleAuthorizationObject this[int Index]	{
			get {			
				int i=-1;
				ReportingRoleAuthorizationObject tmp=null;
				// Without an order list, position means enumeration order of m_diction, which
				// shifts after adds and removes. For example, index 2 returns the third entry, and
				// an index past the end returns null.
				if(m_orderlist == null ) {
					ReportingRoleAuthorizationObjectsEnumerator enumerator = GetEnumerator();
					while(enumerator.MoveNext() ) {
						++i;
						tmp = enumerator.Current;
						if(i==Index)
							return tmp;
					}
				}
				else {

					// When the index is beyond the list, members not yet listed are appended from
					// the current count upward. For example, with 3 listed and 5 stored, the two
					// missing members get positions 3 and 4, in dictionary order.
					if(Index >= m_orderlist.Count ) {

						foreach (System.Collections.DictionaryEntry entry in m_diction) {
							DataObjectBase obj = (DataObjectBase)entry.Value;
							System.Guid key = obj.Identification();
							// this line can be false if the grid was shown a call to this member previously.
							// We need to add the object to the end of the list, instead of simply updating the list.
							if (!m_orderlist.ContainsValue(key)) {
								m_orderlist.Add(m_orderlist.Count, obj.Identification());
							}
						}
					}
						
					if(Index < m_orderlist.Count) {
						System.Guid key = m_orderlist[Index];
						// Resolving through the GUID indexer reapplies the access checks and the
						// missing-key rule.
						return this[key]; 
					}
				}
				return null;
			}
		}

		/// <remarks/>
		public new ReportingRoleAuthorizationObjectsEnumerator GetEnumerator() {
			CheckTimeStamp();
			OnAccess();
			return new ReportingRoleAuthorizationObjectsEnumerator(base.GetEnumerator());
		}

		/// <remarks/>
		public class ReportingRoleAuthorizationObjectsEnumerator{
			private System.Collections.IEnumerator baseEnumerator;
  
			/// <remarks/>
			public ReportingRoleAuthorizationObjectsEnumerator(System.Collections.IEnumerator baseEnum) {
				baseEnumerator = baseEnum;
			}
			/// <remarks/>
			public bool MoveNext() { 
				return baseEnumerator.MoveNext();
			}
 
			/// <remarks/>
			public ReportingRoleAuthorizationObject Current { get{
																	 object value = baseEnumerator.Current;
																	 return (ReportingRoleAuthorizationObject)((System.Collections.DictionaryEntry)value).Value;
																 }
																}
			/// <remarks/>
			public void Reset() {
				baseEnumerator.Reset();
			}
		}

		/// <remarks/>
		public ReportingRoleAuthorizationObjects RummageTrashcan() {
			CheckTimeStamp();
			OnAccess();
			// The trash view is a separate read-only collection with no parent, marked as trash,
			// and sharing this collection's root and where clause.
			ReportingRoleAuthorizationObjects items = new ReportingRoleAuthorizationObjects(null,true);
			items.m_isTrash = true;
			items.Root(this.Root());
			items.m_WhereClause = m_WhereClause;
			ReportingRoleAuthorizationObject member;
			foreach(object obj in m_trashcan) {
				member =(ReportingRoleAuthorizationObject)((System.Collections.DictionaryEntry)obj).Value;
				if (member != null) {
					items.m_diction.Add(member.Identification(),member);
				}
			}
			//Check if the trashcan is Initialized
			if (items.Count == 0) {
				// If nothing is cached, the trash is loaded from the store and cached in
				// m_trashcan by identification. Failures are logged, and the method then returns
				// null.
				try {
					items.Refresh(true);
					foreach (DataObjectBase trashed in items) {
						m_trashcan[trashed.Identification()] = trashed;
					}
				}
				catch (System.Exception ex) {
					AlnoLix.Tools.Log.LOG.WriteError(ex, new string[0]);
				}
			}
			if (items.Count == 0)
				return null;
			return items;
		}

		/// <remarks/>
		public override string ObjectType() {
			return "ModelRoleAuthorizationObject";
		}

		internal override string IdentificationColumn() {
			return "ID";
		}

		internal override bool IsSsoMember() {
			return false;
		}

		internal override bool MultipleParentType() {
			return true;
		}

		internal override bool CheckoutEnabled() {
			return true;
		}

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) {
			// The GUID constructor throws FormatException if the ID column's text is not a GUID.
			System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
			ReportingRoleAuthorizationObject obj = this.Root().Factory.CreateReportingRoleAuthorizationObject(id, this, this.IsReadOnly);
			// A row refresh happens only for objects that are not yet valid and not checked out,
			// so a checked-out object keeps its local values.
			if (obj != null && !obj.IsValid && !obj.IsCheckedout)
				obj.Refresh(dr);
			try
			{
				// If the StampStatus conversion or the later calls throw, the exception is
				// swallowed and the object is returned without those steps.
				AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch (System.Exception) { }
			return obj;
		}

		/// <remarks/>
		public ReportingRoleAuthorizationObject Add() {
			return Add(System.Guid.NewGuid());
		}

		/// <remarks/>
		public ReportingRoleAuthorizationObject Add(System.Guid id) {
			OnAccess();
			ReportingRoleAuthorizationObject obj = null;
			// A read-only collection throws, and a null result from the factory returns null
			// without adding anything.
			if (!IsReadOnly)
			{
				obj = this.Root().Factory.CreateReportingRoleAuthorizationObject(id, this, this.IsReadOnly);

				if (obj != null)
				{
					// The member is marked New, linked to the parent role, post-initialized and
					// only then added.
					obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

					if (m_Parent is ReportingRole)
					{
						obj.ReportingRole = (ReportingRole)m_Parent;
					}
					obj.PostInitialize();
					AddMemberToCollection(obj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}
	}
}
