/*
 * Holds ReportingReport members in the base collection's Guid-keyed dictionary and exposes its
 * parent as a ReportingFolder. Readers call CheckTimeStamp and OnAccess before touching the
 * dictionary; members can be found by Guid, by position (through m_orderlist when present) or by a
 * case-insensitive name scan. RummageTrashcan collects deleted reports into a read-only copy, from
 * the cached trashcan or else from the database. CreateMember and Add build reports through the
 * root's factory, passing each report's type ID together with its own ID.
 */
using System;
using System.Collections;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Tree.IO;

namespace AlnoLix.Tree
{
		public class ReportingReports : DataCollectionBase
		{
			protected internal ReportingReports(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly)
			{
			}

			#region Public Indexers
			public ReportingReport this[Guid key]
			{
				get
				{
					CheckTimeStamp();
					OnAccess();
					
					object Obj = m_diction[key];
					// A missing key gives null unless the root's IndexerThrowsException is set, in
					// which case it throws.
					if (Obj == null && Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
					}
					return (ReportingReport) Obj;

				}
			}
			public ReportingReport this[int Index]
			{
				get
				{
					int index = -1;
					ReportingReport Obj = null;

					// Without an order list, Index counts members in enumeration order; an index
					// past the end, or a negative one, returns null.
					if (m_orderlist == null)
					{
						ReportingReportsEnumerator Enum = GetEnumerator();
						while (Enum.MoveNext())
						{
							index++;
							Obj = Enum.Current;
							if (index == Index)
							{
								return Obj;
							}
						}
					}
					else
					{
						// An index past the list first appends every unlisted member at the next
						// position, e.g. 3 listed out of 5 members adds positions 3 and 4.
						if (Index >= m_orderlist.Count)
						{
							// When no order is set, the collection expands dynamically
							foreach (DictionaryEntry entry in m_diction)
							{
								DataObjectBase dataobject = ((DataObjectBase) entry.Value);
								Guid objectID = dataobject.Identification();
								if (! m_orderlist.ContainsValue(objectID))
								{
									m_orderlist.Add(m_orderlist.Count, dataobject.Identification());
								}
							}
						}

						if (Index<m_orderlist.Count)
						{
							Guid id = m_orderlist[Index];
							return this[id];
						}
					}
					return null;
				}
			}

			public ReportingReportsEnumerator GetEnumerator()
			{
				CheckTimeStamp();
				OnAccess();
				return new ReportingReportsEnumerator(base.GetEnumerator());
			}
            /// <summary>
            /// یافتن اشیاء فیزیکی حذف شده
            /// </summary>
            /// <returns></returns>
            public ReportingReports RummageTrashcan()
            {
                this.CheckTimeStamp();
                this.OnAccess();
                // The copy is parentless and read-only, so its Parent property returns null and
                // Add on it throws.
                ReportingReports objects = new ReportingReports(null, true);

                objects.m_isTrash = true;
                objects.Root(this.Root());
                objects.m_WhereClause = this.m_WhereClause;

                //در کش
                foreach (DictionaryEntry item in this.m_trashcan)
                {
                    ReportingReport obj = (ReportingReport)item.Value;
                    if (obj != null)
                    {
                        objects.m_diction.Add(obj.Identification(), obj);
                    }
                }

                // Falls back to the database only when the cache was empty; an exception is logged
                // rather than passed on.
                if (objects.Count == 0)
                {
                    try
                    {
                        //بانک 
                        objects.Refresh(true);

                        //فقط اشیائی که در بانک وجود دارند به کش اضافه می شوند
                        foreach (DataObjectBase obj in objects)
                        {
                            // Assignment overwrites existing keys, so rummaging again does not
                            // fail on reports already cached.
                            this.m_trashcan[obj.Identification()] = obj;
                        }
                    }
                    catch (Exception ex)
                    {
                        Log.LOG.WriteError(ex);
                    }
                }

                // Returns null rather than an empty collection when nothing was found.
                if (objects.Count == 0) return null;

                return objects;
            }
			public ReportingReport this[string memberName]
			{
				get
				{
					CheckTimeStamp();
					OnAccess();
					ReportingReport Obj = Name(memberName);
					// A null or unknown name gives null unless IndexerThrowsException is set, in
					// which case even a null name throws.
					if (Obj == null && Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
					}
					return Obj;
				}
			}
            public bool ContainsName(string name)
            {
                // Goes through Name, so it runs the same checks but never throws for a missing
                // name.
                return (Name(name) != null);
            }
			#endregion

            #region Private methods

			private ReportingReport Name(string membername)
			{
				if (membername == null)
				{
					return null;
				}
				ReportingReport Obj = null;
				ReportingReportsEnumerator Enum = GetEnumerator();
				while(Enum.MoveNext())
				{
					Obj = Enum.Current;
					// Both sides are upper-cased before comparing, e.g. "Sales" matches "SALES";
					// the first match in enumeration order wins and members with a null Name are
					// skipped.
					if (Obj != null && Obj.Name != null && Obj.Name.ToUpper().Equals(membername.ToUpper()))
					{
						return Obj;
					}
				}
				return null;
			}

			#endregion


			#region Public Classes
			public class ReportingReportsEnumerator
			{
				private IEnumerator baseEnumerator;
				public ReportingReportsEnumerator(IEnumerator baseEnum)
				{
					baseEnumerator = baseEnum;
				}

				public bool MoveNext()
				{
					return baseEnumerator.MoveNext();
				}

				public ReportingReport Current
				{
					get
					{
						object obj = baseEnumerator.Current;
						// Each base item is a DictionaryEntry whose value is cast to
						// ReportingReport.
						return (ReportingReport) ((DictionaryEntry) obj).Value;
					}
				}

				public void Reset()
				{
					baseEnumerator.Reset();
				}
			}
			#endregion
			#region IDataObjectCollection Members

			public override string ObjectType()
			{
				return "ReportingReport";
			}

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

			#region Parent

			internal new ReportingFolder Parent
			{
				get
				{
					// Cast of the stored parent; it is null for a parentless collection and throws
					// for a parent of another type.
					return (ReportingFolder) m_Parent;
				}
			}

			#endregion

			protected internal override DataObjectBase CreateMember(DataRow dr)
			{
				Guid id = new Guid(dr[IdentificationColumn()].ToString());
				// The row must also carry IDReportingReportType as Guid text, which the factory
				// receives along with the ID.
				ReportingReport objMember = Root().Factory.CreateReportingReport(id,new Guid(dr["IDReportingReportType"].ToString()),this, IsReadOnly);
				if (objMember != null)
				{
					// Only members that are neither valid nor checked out take the row's values,
					// so a checked-out report keeps its state.
					if (!objMember.IsValid && ! objMember.IsCheckedout)
					{
						objMember.Refresh(dr);
					}
					try
					{
						// Any exception while reading StampStatus or initialising is caught and
						// ignored, which also skips PostInitialize.
						EObjectStatus stat = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
						objMember.InitStatus(stat,false);
						objMember.PostInitialize();
					}
					catch(Exception) 
					{
					}
				}
				return objMember;
			}

			#region IDataObjectCollectionFrame Members
			public ReportingReport Add(Guid idIDReportingReportType)
			{
				// Generates a new Guid for the report.
				return Add(System.Guid.NewGuid(),  idIDReportingReportType);
			}
			public ReportingReport Add(Guid id,  Guid idIDReportingReportType)
			{
				OnAccess();
				ReportingReport objReturn = null;
				if (!IsReadOnly)
				{
					ReportingReport objMember = Root().Factory.CreateReportingReport(id, idIDReportingReportType, this, IsReadOnly);
					if (objMember != null)
					{
						// The type ID and parent folder ID are set after the New status and before
						// PostInitialize.
						objMember.InitStatus(EObjectStatus.New | EObjectStatus.Initializing, true);
						objMember.ReportingReportTypeID = idIDReportingReportType;
						// Requires a parent: its Identification becomes the new report's parent
						// folder ID.
						objMember.IDReportingParentFolder = m_Parent.Identification();
						objMember.PostInitialize();
						AddMemberToCollection(objMember);
						objReturn = objMember;
					}
				}
				else
				{
					// A read-only collection refuses Add with an exception.
					throw new CollectionIsReadOnlyException(ObjectType());
				}

				return objReturn;
			}
			#endregion
		}
}
