/*
 * Holds the ReportingPOV members of one reporting folder, keyed by Guid in the base dictionary,
 * and looks them up by ID, by position or by name ignoring case. Lookups call CheckTimeStamp and
 * OnAccess before reading. Name lookup walks the typed enumerator, which unwraps the dictionary
 * entries. Add creates a member through the root's factory, marks it new and ties it to the parent
 * folder; CreateMember builds members from data rows. RummageTrashcan gathers deleted members into
 * a separate read-only collection.
 */
using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;


namespace AlnoLix.Tree
{
	public class ReportingPOVs : DataCollectionBase
	{
	#region " Constructor/ Destructor "

		protected internal ReportingPOVs(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

	#endregion

		#region " GET Routine "

		#region " This[key] "

		public ReportingPOV this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();

				object ret;
				ret = m_diction[key];

				// A missing key returns null unless the root is set to make indexers throw.
				if (ret == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}

				return (ReportingPOV)ret;
			}
		}

		#endregion


		#region " This[Index] "

		/// <summary>
		/// With no order list, members are counted in enumeration order. With one, an index past
		/// its end first appends each dictionary member not yet listed at the next positions. For
		/// example, with 3 ordered IDs and 5 members, index 4 adds the two missing IDs as positions
		/// 3 and 4 in dictionary order, then returns position 4 through the Guid indexer. An index
		/// still past the end gives null.
		/// </summary>
		public ReportingPOV this[int Index]
		{
			get
			{
				int j = -1;
				ReportingPOV obj = null;
				
				if (m_orderlist == null)
				{
					ReportingPOVsEnumerator enumerator = this.GetEnumerator();
					
					while (enumerator.MoveNext())
					{
						j += 1;
						obj = enumerator.Current;
						if (j == Index)
						{
							return obj;
						}
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry pair in m_diction)
						{
							DataObjectBase member = (DataObjectBase)pair.Value;
							Guid ID = member.Identification();
							if (! m_orderlist.ContainsValue(ID))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					
					if (Index < m_orderlist.Count)
					{
						
						Guid guid = m_orderlist[Index];
						return this[guid];
					}
				
				}
				return null;

			}
		}

		#endregion

		#region " GetEnumerator "

		public ReportingPOVsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingPOVsEnumerator(base.GetEnumerator());
		}

		#endregion

		#region " RummageTrashcan "

		/// <summary>
		/// Entries already in this collection's trashcan are copied first. Only when there are none
		/// is the new collection refreshed from storage, and whatever it loads is stored back into
		/// the trashcan for later calls. A failure there is logged, not thrown, and an empty result
		/// gives null rather than an empty collection.
		/// </summary>
		public ReportingPOVs RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			ReportingPOVs objs;
			objs = new ReportingPOVs(null, true);
			objs.m_isTrash = true;
			objs.Root(this.Root());
			objs.m_WhereClause = m_WhereClause;
			ReportingPOV obj;
			foreach (DictionaryEntry entry in m_trashcan)
			{
				obj = (ReportingPOV)entry.Value;
				if (obj != null)
				{
					objs.m_diction.Add(obj.Identification(), obj);
				}
			}
			if (objs.Count == 0)
			{
				try
				{
					objs.Refresh(true);
					foreach (DataObjectBase member in objs)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception exc)
				{
					LOG.WriteError(exc);
				}
			}
			if (objs.Count == 0)
			{
				return null;
			}
			else
			{
				return objs;
			}
		}

		#endregion

		#region " This[string] "

		public ReportingPOV this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();

				ReportingPOV obj = Name(memberName);

				if (obj == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}

				return obj;
			}
		}

		#endregion

		#region " ContainsName "

		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}

		#endregion

		#region " Name "

		/// <summary>
		/// Upper-cased names are compared, so 'Sales' matches 'SALES'. Members with a null name are
		/// skipped, and the first match in enumeration order wins.
		/// </summary>
		private ReportingPOV Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}

			ReportingPOV retObj = null;
			ReportingPOVsEnumerator enu = this.GetEnumerator();
			while (enu.MoveNext())
			{
				retObj = enu.Current;
				if (retObj != null && retObj.Name != null && retObj.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return retObj;
				}
			}
			return null;

		}

		#endregion


		public class ReportingPOVsEnumerator
		{
			private IEnumerator baseEnumerator;

			public ReportingPOVsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public ReportingPOV Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ReportingPOV)((DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion

		#region " DataObjectBase Implementation "


		public override string ObjectType()
		{
			return "ReportingPOV";
		}

		/// <summary>
		/// Identification
		/// </summary>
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

		/// <summary>
		/// Casts the parent to ReportingFolder, so a collection whose parent is of another type
		/// throws here.
		/// </summary>
		internal ReportingFolder Parent
		{
			get
			{
				return (ReportingFolder)m_Parent;
			}
		}
		
		
		/// <summary>
		/// The member the factory returns is refreshed from the row only when it is neither valid
		/// nor checked out, so a checked-out member keeps its local values. Its status comes from
		/// the StampStatus column. Any exception while reading or applying that status,
		/// PostInitialize included, is swallowed and the member is returned anyway.
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ReportingPOV tmpObj = this.Root().Factory.CreateReportingPOV(id, this, this.IsReadOnly);
			if (tmpObj != null)
			{
				if (tmpObj.IsValid == false && tmpObj.IsCheckedout == false)
				{
					tmpObj.Refresh(dr);
				}
			}
			
			try
			{
				int stampStatus = Convert.ToInt32(dr["StampStatus"]);
				tmpObj.InitStatus((AlnoLix.ServerAPI.Database.EObjectStatus)stampStatus, false);
                tmpObj.PostInitialize();
			}
			catch (Exception)
			{
			}

			return tmpObj;
		}

		#endregion

		#region " Add methods "

		public ReportingPOV Add()
		{
			return this.Add(Guid.NewGuid());
		}

		public ReportingPOV Add(Guid id)
		{
			OnAccess();
			ReportingPOV objnew = null;
			
			if (IsReadOnly == false)
			{
				ReportingPOV obj = this.Root().Factory.CreateReportingPOV(id, this, IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					
					// This assignment goes through the public setter, so the same CanChange check
					// applies. m_Parent must be set, because its ID is read here.
					obj.IDReportingFolder = m_Parent.Identification();
					obj.PostInitialize();
						AddMemberToCollection(obj);
					objnew = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			
			return objnew;
		}

		#endregion


	}
}
