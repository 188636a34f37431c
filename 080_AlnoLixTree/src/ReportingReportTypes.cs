/*
 * Holds a keyed set of ReportingReportType members and exposes them by Guid, by position, by
 * case-insensitive name and by an EReportingReportType value, plus a typed enumerator. Lookups
 * call CheckTimeStamp and OnAccess before reading m_diction, and name lookups walk the enumerator.
 * CreateMember turns rows into members with a fixed initial status, and Add creates new ones.
 * RummageTrashcan builds a read-only collection from m_trashcan and loads from storage when the
 * cached trash is empty.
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
	public class ReportingReportTypes :
		AlnoLix.Tree.DataCollectionBase
	{
		/// <summary></summary>
		public class ReportingReportTypesEnumerator
		{

			private IEnumerator baseEnumerator;

			/// <summary></summary>
			public ReportingReportTypesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary></summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary></summary>
			public ReportingReportType Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// Items are DictionaryEntry values; the entry's key is dropped.
					return (ReportingReportType)((DictionaryEntry)current).Value;
				}
			}

			/// <summary></summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}

		} // ReportingReportTypesEnumerator

		/* constructor */
		/// <summary></summary>
		protected internal ReportingReportTypes(DataObjectBase Parent, bool ReadOnly) :
			base(Parent, ReadOnly)
		{
		}  //  ReportingReportTypes


		/// <summary></summary>
		public ReportingReportType this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object oi = m_diction[key];
				// A missing key gives null, or an exception when the root enables throwing
				// indexers.
				if ((oi == null && this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				} // if
				return (ReportingReportType)oi;
			} // get
		} //  this[]


		/// <summary></summary>
		public ReportingReportType this[int Index]
		{
			get
			{
				// Without an order list, Index counts members in enumeration order from 0, and a
				// negative or too-large Index returns null.
				int counter = -1;
				ReportingReportType member = null;
				if ((m_orderlist == null))
				{
					ReportingReportTypes.ReportingReportTypesEnumerator enumerator = this.GetEnumerator();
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
					// Members missing from m_orderlist are appended in dictionary order, each
					// keyed by the current Count. Example: with an order list of 3 and Index 4,
					// unseen ids go to positions 3, 4 and on, and the member at 4 is returned if
					// one exists.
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
				return null;
			} // get
		} //  this[]


		/// <summary></summary>
		public ReportingReportTypes.ReportingReportTypesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingReportTypes.ReportingReportTypesEnumerator(base.GetEnumerator());
		} //  GetEnumerator


		/// <summary></summary>
		public ReportingReportTypes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view has no parent, is read-only and copies this root and where clause, so
			// a refresh covers the same scope.
			ReportingReportTypes rcol = new ReportingReportTypes(null, true);
			rcol.m_isTrash = true;
			rcol.Root(this.Root());
			rcol.m_WhereClause = m_WhereClause;
			foreach (object Obj in m_trashcan)
			{
				ReportingReportType member = (ReportingReportType)((DictionaryEntry)Obj).Value;
				if ((member != null))
				{
					rcol.m_diction.Add(member.Identification(), member);
				} // if
			} // foreach
			// Storage is queried only when the cached trash is empty; loaded members are stored
			// back in m_trashcan by id, and errors are logged instead of thrown.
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
			// An empty trash returns null.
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
		public ReportingReportType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// Found by a linear scan; with the throwing option, a missing name raises the same
				// exception type as a missing key.
				ReportingReportType m = this.Name(memberName);
				if ((m == null && this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				} // if
				return m;
			} // get
		} //  this[]


		/// <summary></summary>
		public bool ContainsName(string name)
		{
			// Never throws for a missing name, unlike the string indexer.
			return !(this.Name(name) == null);
		} //  ContainsName


		private ReportingReportType Name(string membername)
		{
			// A null name gives null and members whose Name is null are skipped. Both sides are
			// upper-cased, so "abc" matches "ABC", and the first match in enumeration order wins.
			if ((membername == null))
			{
				return null;
			} // if
			ReportingReportType o = null;
			ReportingReportTypes.ReportingReportTypesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				o = enumerator.Current;
				if ((o != null && o.Name != null && o.Name.ToUpper().Equals(membername.ToUpper())))
				{
					return o;
				} // if
			} // while
			return null;
		} //  Name


		/// <summary></summary>
		public ReportingReportType this[EReportingReportType enumKey]
		{
			get
			{
				// Maps the enum value to its Guid, then applies the Guid indexer's null-or-throw
				// rule.
				Guid guid = ReportingReportType.GetEnumID(enumKey);
				return this[guid];
			} // get
		} // indexer this[EReportingReportType] 

		/// <summary></summary>
		public override string ObjectType()
		{
			return ReportingReportType.ObjectName();
		}  //  ObjectType()


		internal override string IdentificationColumn()
		{
			return ReportingReportType.MEMBER_ID;
		}  //  IdentificationColumn()


		internal override bool IsSsoMember()
		{
			return ReportingReportType.OBJECTGROUP_SSO;
		}  //  IsSSOMember() 

		internal override bool MultipleParentType()
		{
			return true;
		}  //  MultipleParentType()

		internal override bool CheckoutEnabled()
		{
			// Checkout is disabled for this collection.
			return false;
		}  //  CheckoutEnabled()

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			ReportingReportType t = this.Root().Factory.CreateReportingReportType(id, this, this.IsReadOnly);
			if (t != null && t.IsValid == false && t.IsCheckedout == false)
			{
				t.Refresh(dr);
			} // if
			try
			{
				// Every member read from a row starts with the enum's default status because no
				// status column is read, and failures during initialization are swallowed.
				EObjectStatus oStatus = default(EObjectStatus);
				t.InitStatus(oStatus, false);
				t.PostInitialize();
			}
			catch (Exception) { }
			return t;
		}  //  CreateMember()


		/// <summary></summary>
		public ReportingReportType Add()
		{
			return this.Add(Guid.NewGuid());
		} //  Add


		/// <summary></summary>
		public ReportingReportType Add(Guid id)
		{
			this.OnAccess();
			ReportingReportType result = null;
			// A read-only collection throws, and a null from the factory gives a null result; no
			// parent link is set before PostInitialize.
			if ((!IsReadOnly))
			{
				ReportingReportType t = this.Root().Factory.CreateReportingReportType(id, this, this.IsReadOnly);
				if ((t != null))
				{
					t.InitStatus(EObjectStatus.New, true);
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
	} // ReportingReportTypes
} // AlnoLix.Tree
