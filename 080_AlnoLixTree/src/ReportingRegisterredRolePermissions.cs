/*
 * Holds ReportingRegisterredRolePermission members in the base collection's Guid-keyed m_diction.
 * The indexers and GetEnumerator call CheckTimeStamp and OnAccess before reading the dictionary,
 * and the int indexer goes through m_orderlist when one exists, appending unlisted IDs to it on
 * demand. RummageTrashcan builds a separate read-only collection flagged as trash, filled from the
 * cached trashcan or, if that is empty, from the database, and writes database results back into
 * the cache. CreateMember turns rows into members and Add creates new ones, both through the
 * root's factory.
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
		public class ReportingRegisterredRolePermissions : DataCollectionBase
		{
			protected internal ReportingRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly)
			{
			}

			#region Public Indexers
			public ReportingRegisterredRolePermission this[Guid key]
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
					return (ReportingRegisterredRolePermission) Obj;

				}
			}
			public ReportingRegisterredRolePermission this[int Index]
			{
				get
				{
					int index = -1;
					ReportingRegisterredRolePermission Obj = null;

					// Without an order list, Index counts members in enumeration order, e.g. Index
					// 2 returns the third member enumerated; any index out of range returns null.
					if (m_orderlist == null)
					{
						ReportingRegisterredRolePermissionsEnumerator Enum = GetEnumerator();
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
						// Before the lookup, every dictionary member whose ID is not yet listed is
						// appended at the next free position, e.g. a list of 3 with 5 members
						// gains positions 3 and 4.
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
							// Resolves through the Guid indexer, so its checks and the
							// IndexerThrowsException rule apply to the listed ID.
							return this[id];
						}
					}
					return null;
				}
			}

			public ReportingRegisterredRolePermissionsEnumerator GetEnumerator()
			{
				CheckTimeStamp();
				OnAccess();
				return new ReportingRegisterredRolePermissionsEnumerator(base.GetEnumerator());
			}
            /// <summary>
            /// یافتن اشیاء فیزیکی حذف شده
            /// </summary>
            /// <returns></returns>
            public ReportingRegisterredRolePermissions RummageTrashcan()
            {
                this.CheckTimeStamp();
                this.OnAccess();
                // The result has no parent and is read-only; it takes this collection's root and
                // where clause before any Refresh is run on it.
                ReportingRegisterredRolePermissions objects = new ReportingRegisterredRolePermissions(null, true);

                objects.m_isTrash = true;
                objects.Root(this.Root());
                objects.m_WhereClause = this.m_WhereClause;

                //در کش
                foreach (DictionaryEntry item in this.m_trashcan)
                {
                    ReportingRegisterredRolePermission obj = (ReportingRegisterredRolePermission)item.Value;
                    if (obj != null)
                    {
                        // Cached trashcan entries are copied first, skipping null values.
                        objects.m_diction.Add(obj.Identification(), obj);
                    }
                }

                // The database is asked only when the cache gave nothing; a failure there is
                // logged and processing continues to the count check.
                if (objects.Count == 0)
                {
                    try
                    {
                        //بانک 
                        objects.Refresh(true);

                        //فقط اشیائی که در بانک وجود دارند به کش اضافه می شوند
                        foreach (DataObjectBase obj in objects)
                        {
                            // Indexer assignment overwrites an existing key, so repeated rummaging
                            // does not fail on IDs already cached.
                            this.m_trashcan[obj.Identification()] = obj;
                        }
                    }
                    catch (Exception ex)
                    {
                        Log.LOG.WriteError(ex);
                    }
                }

                // Callers get null, not an empty collection, when nothing was found.
                if (objects.Count == 0) return null;

                return objects;
            }
			#endregion

            #region Public Classes

			public class ReportingRegisterredRolePermissionsEnumerator
			{
				private IEnumerator baseEnumerator;
				public ReportingRegisterredRolePermissionsEnumerator(IEnumerator baseEnum)
				{
					baseEnumerator = baseEnum;
				}

				public bool MoveNext()
				{
					return baseEnumerator.MoveNext();
				}

				public ReportingRegisterredRolePermission Current
				{
					get
					{
						object obj = baseEnumerator.Current;
						return (ReportingRegisterredRolePermission) ((DictionaryEntry) obj).Value;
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
                return "RegisterredModelRolePermission";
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

			#region Create Member
			protected internal override DataObjectBase CreateMember(DataRow dr)
			{
				// The ID column must hold Guid text, otherwise the Guid constructor throws and no
				// member is made for the row.
				Guid id = new Guid(dr[IdentificationColumn()].ToString());
                ReportingRegisterredRolePermission objMember = Root().Factory.CreateReportingRegisterredRolePermission(id, this, IsReadOnly);
				if (objMember != null)
				{
					// Only members that are neither valid nor checked out take their values from
					// the row, so a checked-out member is not refreshed.
					if (!objMember.IsValid && ! objMember.IsCheckedout)
					{
						objMember.Refresh(dr);
					}
					try
					{
						// StampStatus is read as an int and cast; any exception here is caught and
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

			#endregion

			#region IDataObjectCollectionFrame Members
			public ReportingRegisterredRolePermission Add()
			{
				// Generates a new Guid for the member.
				return Add(System.Guid.NewGuid());
			}
			public ReportingRegisterredRolePermission Add(Guid id)
			{
				OnAccess();
				ReportingRegisterredRolePermission objReturn = null;
				if (!IsReadOnly)
				{
					ReportingRegisterredRolePermission objMember = Root().Factory.CreateReportingRegisterredRolePermission(id, this, IsReadOnly);
					if (objMember != null)
					{
						// The new member is marked New and Initializing before PostInitialize
						// runs.
						objMember.InitStatus(EObjectStatus.New | EObjectStatus.Initializing, true);
                        // The back-link is set only when the parent is a ReportingRolePermission;
                        // any other parent leaves it unset.
                        if (m_Parent is ReportingRolePermission)
                        {
                            objMember.ReportingRolePermission = (ReportingRolePermission)m_Parent;
                        }
						objMember.PostInitialize();
						AddMemberToCollection(objMember);
						objReturn = objMember;
					}
				}
				else
				{
					// A read-only collection refuses Add with an exception rather than returning
					// null.
					throw new CollectionIsReadOnlyException(ObjectType());
				}

				return objReturn;
			}
			#endregion
		}
}
