/*
 * Holds a keyed set of ReportingAlias members on top of DataCollectionBase and exposes them by
 * Guid, by position and through a typed enumerator. Lookups first call CheckTimeStamp and
 * OnAccess, then read m_diction, and position lookups may extend m_orderlist with members it
 * lacks. Rows become members through CreateMember and new members come from Add. RummageTrashcan
 * builds a separate read-only collection from m_trashcan and loads it from storage when the cached
 * trash is empty.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.IO.Compression;
	using System.Collections;
	using System.Runtime.InteropServices;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tools.Data.Encryption;
	using AlnoLix.Tools;
	using AlnoLix.Tools.Log;
	using AlnoLix.Tools.Security;

	/// <summary>
	/// </summary>
	public class ReportingAliass :
		AlnoLix.Tree.DataCollectionBase
	{
		/// <summary></summary>
		public class ReportingAliassEnumerator
		{

			/// <summary>
			/// Wraps the base enumerator, whose items are DictionaryEntry values with the member
			/// stored in Value.
			/// </summary>
			private IEnumerator baseEnumerator;

			/// <summary></summary>
			public ReportingAliassEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary></summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary></summary>
			public ReportingAlias Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// The entry's key is dropped, and the cast fails if a Value is not a
					// ReportingAlias.
					return (ReportingAlias)((DictionaryEntry)current).Value;
				}
			}

			/// <summary></summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}

		} // ReportingAliassEnumerator

		/* constructor */
		/// <summary></summary>
		protected internal ReportingAliass(DataObjectBase Parent, bool ReadOnly) :
			base(Parent, ReadOnly)
		{
		}  //  ReportingAliass


		/// <summary></summary>
		public ReportingAlias this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object oi = m_diction[key];
				// A missing key yields null, unless the root is set to make indexers throw.
				if ((oi == null && this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				} // if
				return (ReportingAlias)oi;
			} // get
		} //  this[]


		/// <summary></summary>
		public ReportingAlias this[int Index]
		{
			get
			{
				// counter starts at -1, so the first member enumerated is position 0; a negative
				// Index never matches and returns null.
				int counter = -1;
				ReportingAlias member = null;
				if ((m_orderlist == null))
				{
					ReportingAliass.ReportingAliassEnumerator enumerator = this.GetEnumerator();
					while (enumerator.MoveNext())
					{
						counter++;
						member = enumerator.Current;
						if ((counter == Index))
						{
							return member;
						} // if
					} // while
				}
				else
				{
					// Members in m_diction that the order list lacks are appended at its end in
					// dictionary enumeration order, each keyed by the list's current Count.
					// Example: with two ordered ids and three members, asking for Index 2 appends
					// the third id at position 2 and then returns that member.
					if ((Index >= m_orderlist.Count))
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = (DataObjectBase)de.Value;
							Guid id = dob.Identification();
							if ((m_orderlist.ContainsValue(id) == false))
							{
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
							} // if
						} // foreach DictionaryEntry
					} // if
					if ((Index < m_orderlist.Count))
					{
						Guid key = m_orderlist[Index];
						return this[key];
					} // if
				} // if (m_orderlist == null)
				// An Index past the last member yields null rather than an exception.
				return null;
			} // get
		} //  this[]


		/// <summary></summary>
		public ReportingAliass.ReportingAliassEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingAliass.ReportingAliassEnumerator(base.GetEnumerator());
		} //  GetEnumerator


		/// <summary></summary>
		public ReportingAliass RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view has no parent, is read-only and shares this root and where clause, so
			// a refresh queries the same scope.
			ReportingAliass rcol = new ReportingAliass(null, true);
			rcol.m_isTrash = true;
			rcol.Root(this.Root());
			rcol.m_WhereClause = m_WhereClause;
			foreach (object Obj in m_trashcan)
			{
				ReportingAlias member = (ReportingAlias)((DictionaryEntry)Obj).Value;
				if ((member != null))
				{
					rcol.m_diction.Add(member.Identification(), member);
				} // if
			} // foreach
			// Storage is queried only when the cached trash holds nothing. Loaded members are
			// written back into m_trashcan by id so the next call reuses them, and failures are
			// logged and leave the result empty.
			if ((rcol.Count == 0))
			{
				try
				{
					rcol.Refresh(true);
					foreach (DataObjectBase member in rcol)
					{
						m_trashcan[member.Identification()] = member;
					} // foreach
				}
				catch (Exception ex)
				{
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				} // try
			} // if
			// An empty trash gives null, not an empty collection.
			if ((rcol.Count == 0))
			{
				return null;
			}
			else
			{
				return rcol;
			} // if (rcol.Count == 0)
		} //  RummageTrashcan

		/// <summary></summary>
		public override string ObjectType()
		{
			return ReportingAlias.ObjectName();
		}  //  ObjectType()


		internal override string IdentificationColumn()
		{
			return ReportingAlias.MEMBER_ID;
		}  //  IdentificationColumn()


		internal override bool IsSsoMember()
		{
			return ReportingAlias.OBJECTGROUP_SSO;
		}  //  IsSSOMember() 

		internal override bool MultipleParentType()
		{
			return true;
		}  //  MultipleParentType()

		internal override bool CheckoutEnabled()
		{
			return true;
		}  //  CheckoutEnabled()

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The identification column must hold a Guid string; anything else throws here, before
			// the factory runs.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			ReportingAlias t = this.Root().Factory.CreateReportingAlias(id, this, this.IsReadOnly);
			// Only a member that is neither valid nor checked out takes values from the row, so a
			// checked-out member keeps its local state.
			if (t != null && t.IsValid == false && t.IsCheckedout == false)
			{
				t.Refresh(dr);
			} // if
			// Any failure reading StampStatus or initializing is swallowed, and the member is
			// returned as it stands, possibly null.
			try
			{
				EObjectStatus oStatus = (EObjectStatus)(Convert.ToInt32(dr["StampStatus"]));
				t.InitStatus(oStatus, false);
				t.PostInitialize();
			}
			catch (Exception) { }
			return t;
		}  //  CreateMember()


		/// <summary></summary>
		public ReportingAlias Add()
		{
			return this.Add(Guid.NewGuid());
		} //  Add


		/// <summary></summary>
		public ReportingAlias Add(Guid id)
		{
			this.OnAccess();
			ReportingAlias result = null;
			// A read-only collection throws, and a null from the factory makes Add return null.
			if ((!IsReadOnly))
			{
				ReportingAlias t = this.Root().Factory.CreateReportingAlias(id, this, this.IsReadOnly);
				if ((t != null))
				{
					t.InitStatus(EObjectStatus.New, true);
					// The alias is linked to its owning Reporting only when this collection's
					// parent is one. Status and link are set before PostInitialize, and the member
					// joins the collection last.
					if (m_Parent is Reporting)
					{
						t.Reporting = (Reporting)m_Parent;
					} // if
					t.PostInitialize();
					AddMemberToCollection(t);
					result = t;
				} // if
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			} // if
			return result;
		} //  Add
	} // ReportingAliass
} // AlnoLix.Tree
