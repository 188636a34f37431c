/*
 * Typed collection of VisualFramework objects belonging to a Project, keyed by Guid on top of
 * DataCollectionBase. Members arrive from data rows through CreateMember or are created by Add.
 * They can be found by Guid, by position (following a saved order list when one exists) or by
 * case-insensitive name. The Guid and name indexers, GetEnumerator and RummageTrashcan call
 * CheckTimeStamp and then OnAccess before reading. RummageTrashcan returns removed members as a
 * separate read-only collection and reloads them when none are cached.
 */
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	public class VisualFrameworks : DataCollectionBase
	{
		protected internal VisualFrameworks(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		public VisualFramework this[System.Guid key]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				var o = m_diction[key];
				// A missing key yields null unless the root is set to make indexers throw.
				if (o == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				return (VisualFramework) o;
			}
		}

		public VisualFramework this[int Index]
		{
			get
			{
				int i = -1;
				VisualFramework o = null;
				// Without an order list, a position is simply the dictionary's enumeration order.
				if (m_orderlist == null)
				{
					//if order list is empty
					VisualFrameworksEnumerator enumerator = this.GetEnumerator();
					while (enumerator.MoveNext())
					{
						i++;
						o = enumerator.Current;
						if (i == Index) return o;
					}
				}
				else
				{
					// if order list is transfered by refresh, diction may have more items
					if (Index >= m_orderlist.Count)
					{
						//add the rest items from diction to m_orderlist
						foreach (DictionaryEntry de in m_diction)
						{
							var member = (DataObjectBase)de.Value;
							System.Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								// Each appended id takes the next free position, so positions stay
								// contiguous. For example, a list holding positions 0 to 2 with
								// two unlisted members gets them at 3 and 4, and Index 4 then
								// resolves.
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}

					if (Index < m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						// Resolves through the Guid indexer, so a listed id without a member gives
						// null or throws, as that indexer decides.
						return this[id];
					}
				}
				return null;
			}
		}

		public VisualFrameworksEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
				
			return new VisualFrameworksEnumerator(base.GetEnumerator());
		}

		public VisualFrameworks RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// The trash view has no parent, is read-only and flagged as trash, and shares this
			// collection's root and where clause.
			VisualFrameworks coll = new VisualFrameworks(null, true);
			coll.m_isTrash = true;
			coll.Root(Root());
			coll.m_WhereClause = m_WhereClause;

			foreach (object o in m_trashcan)
			{
				var dobj = (VisualFramework) ((DictionaryEntry)o).Value;
				if (dobj != null) coll.m_diction.Add(dobj.Identification(),dobj);
			}

			// Only when nothing is cached does the method reload with Refresh(true). Every loaded
			// member is then stored in m_trashcan by id for later calls.
			if (coll.Count == 0)
			{
				try
				{
					coll.Refresh(true);

					foreach (DataObjectBase dobj in coll)
					{
						m_trashcan[dobj.Identification()] = dobj;
					}
				}
				catch (System.Exception ex)
				{
					// A failed reload is logged and not rethrown, leaving whatever was loaded so
					// far.
					Tools.Log.LOG.WriteError(ex, new string[0]);
				}
			}

			// Callers get null instead of an empty collection.
			if (coll.Count == 0) return null;
			return coll;
		}

		public VisualFramework this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				VisualFramework o = Name(memberName);
				if (o == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return o;
			}
		}

		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}

		private VisualFramework Name(string membername)
		{
			if (membername == null) return null;
			VisualFramework member = null;
			VisualFrameworksEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				member = enumerator.Current;
				// Both names are upper-cased, so "Main" matches "MAIN". Members without a name are
				// skipped, and the first match in enumeration order wins.
				if (member != null) if (member.Name != null) if (member.Name.ToUpper().Equals(membername.ToUpper())) return member;
			}
			return null;
		}

		/// <summary>
		/// Type name used when the indexers throw for a missing member.
		/// </summary>
		public override string ObjectType()
		{
			return "VisualFramework";
		}

		internal override string IdentificationColumn()
		{
			// Column from which CreateMember reads each member's Guid.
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
		internal Project Parent
		{
			get
			{
				return (Project) m_Parent;
			}
		}

		// the factory
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold Guid text, or the Guid constructor throws before any member
			// is made.
			System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
			VisualFramework member = Root().Factory.CreateVisualFramework(id, this, this.IsReadOnly);
			if (member != null)
			{
				// Row data is applied only to a member that is neither valid yet nor checked out,
				// so a checked-out member keeps its current values.
				if (member.IsValid == false && member.IsCheckedout == false) member.Refresh(dr);
			}
			// Any failure while setting the status is swallowed, for example a missing or
			// non-numeric StampStatus column, and the member is returned as it stands.
			try
			{
				var status = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);
				member.PostInitialize();
			}
			catch (System.Exception)
			{
			}

			return member;
		}


		//the adder
		public VisualFramework Add()
		{
			// Uses a fresh random Guid as the new member's id.
			return this.Add(System.Guid.NewGuid());
		}
		public VisualFramework Add(System.Guid id)
		{
			OnAccess();
			VisualFramework item = null;
			
			if (!IsReadOnly)
			{
                var member = Root().Factory.CreateVisualFramework(id, this, this.IsReadOnly);
				if (member != null)
				{
					// The member is marked New and given the parent project's id before
					// PostInitialize runs and before it joins the collection. If the factory
					// returns null, nothing is added and null is returned.
					member.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    member.IDProject = m_Parent.Identification();
					member.PostInitialize();
					AddMemberToCollection(member);
					item = member;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return item;
		}

		public class VisualFrameworksEnumerator
		{

			private IEnumerator baseEnumerator;

			public VisualFrameworksEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public VisualFramework Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// Unwraps the dictionary entry to its value. Reading Current before MoveNext
					// fails in the underlying enumerator.
					DictionaryEntry de = (DictionaryEntry)current;
					return (VisualFramework) de.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
