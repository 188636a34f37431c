/*
 * Holds SettingDataType members in the base collection's Guid-keyed dictionary and adds an indexer
 * that turns an ESettingDataType value into its Guid with SettingDataType.GetEnumID. Readers call
 * CheckTimeStamp and OnAccess before reading the dictionary, and members can be found by Guid,
 * position, enum value or case-insensitive name. Rows become members through the root's factory
 * with their status taken from the constant 0 instead of a row column, and CheckoutEnabled reports
 * false. RummageTrashcan returns deleted members from the cached trashcan or the database, or null
 * when there are none.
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
		public class SettingDataTypes : DataCollectionBase
		{
			protected internal SettingDataTypes(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly)
			{
			}

			#region Public Indexers
			public SettingDataType this[Guid key]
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
					return (SettingDataType) Obj;

				}
			}
			public SettingDataType this[int Index]
			{
				get
				{
					int index = -1;
					SettingDataType Obj = null;

					// Without an order list, Index counts members in enumeration order;
					// out-of-range indexes return null.
					if (m_orderlist == null)
					{
						SettingDataTypesEnumerator Enum = GetEnumerator();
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
						// An index past the list first appends each unlisted member at the next
						// position, e.g. 2 listed out of 4 members adds positions 2 and 3.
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
							// Goes through the Guid indexer, so its checks and throw rule apply.
							return this[id];
						}
					}
					return null;
				}
			}

			public SettingDataTypesEnumerator GetEnumerator()
			{
				CheckTimeStamp();
				OnAccess();
				return new SettingDataTypesEnumerator(base.GetEnumerator());
			}
            /// <summary>
            /// یافتن اشیاء فیزیکی حذف شده
            /// </summary>
            /// <returns></returns>
            public SettingDataTypes RummageTrashcan()
            {
                this.CheckTimeStamp();
                this.OnAccess();
                // The copy is parentless, read-only and flagged as trash, and takes this
                // collection's root and where clause.
                SettingDataTypes objects = new SettingDataTypes(null, true);

                objects.m_isTrash = true;
                objects.Root(this.Root());
                objects.m_WhereClause = this.m_WhereClause;

                //در کش
                foreach (DictionaryEntry item in this.m_trashcan)
                {
                    SettingDataType obj = (SettingDataType)item.Value;
                    if (obj != null)
                    {
                        objects.m_diction.Add(obj.Identification(), obj);
                    }
                }

                // The database is used only when the cached trashcan yielded nothing; a failure is
                // logged and not rethrown.
                if (objects.Count == 0)
                {
                    try
                    {
                        //بانک 
                        objects.Refresh(true);

                        //فقط اشیائی که در بانک وجود دارند به کش اضافه می شوند
                        foreach (DataObjectBase obj in objects)
                        {
                            // Assignment overwrites existing keys, so repeated calls do not fail
                            // on cached IDs.
                            this.m_trashcan[obj.Identification()] = obj;
                        }
                    }
                    catch (Exception ex)
                    {
                        Log.LOG.WriteError(ex);
                    }
                }

                // Returns null instead of an empty collection.
                if (objects.Count == 0) return null;

                return objects;
            }
			public SettingDataType this[string memberName]
			{
				get
				{
					CheckTimeStamp();
					OnAccess();
					SettingDataType Obj = Name(memberName);
					// A null or unknown name gives null unless IndexerThrowsException is set, in
					// which case it throws.
					if (Obj == null && Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
					}
					return Obj;
				}
			}
            public bool ContainsName(string name)
            {
                // Uses Name, so it never throws for a missing name.
                return (Name(name) != null);
            }
			#endregion

            #region Private methods

			private SettingDataType Name(string membername)
			{
				if (membername == null)
				{
					return null;
				}
				SettingDataType Obj = null;
				SettingDataTypesEnumerator Enum = GetEnumerator();
				while(Enum.MoveNext())
				{
					Obj = Enum.Current;
					// Compares upper-cased forms, e.g. "Text" matches "TEXT"; the first match in
					// enumeration order is returned and members with a null Name are skipped.
					if (Obj != null && Obj.Name != null && Obj.Name.ToUpper().Equals(membername.ToUpper()))
					{
						return Obj;
					}
				}
				return null;
			}

			#endregion


			#region Public Classes
			public class SettingDataTypesEnumerator
			{
				private IEnumerator baseEnumerator;
				public SettingDataTypesEnumerator(IEnumerator baseEnum)
				{
					baseEnumerator = baseEnum;
				}

				public bool MoveNext()
				{
					return baseEnumerator.MoveNext();
				}

				public SettingDataType Current
				{
					get
					{
						object obj = baseEnumerator.Current;
						// Each base item is a DictionaryEntry whose value is cast to
						// SettingDataType.
						return (SettingDataType) ((DictionaryEntry) obj).Value;
					}
				}

				public void Reset()
				{
					baseEnumerator.Reset();
				}
			}
			#endregion
			#region IDataObjectCollection Members

			public SettingDataType this[ESettingDataType enumKey]
			{
				get
				{
					// The enum value is mapped to a Guid, then the Guid indexer applies its checks
					// and its null-or-throw rule.
					Guid enumID = SettingDataType.GetEnumID(enumKey);
					return this[enumID];
				}
			}

			#endregion
            #region ITreeBase Members

			public override string ObjectType()
			{
				return "SettingDataType";
			}

			#endregion
            #region IDataObjectCollection Members

			internal override string IdentificationColumn()
			{
				return "ID"; 
			}

			internal override bool IsSsoMember()
			{
                    return false;
			}

			#endregion
            #region IDataObjectCollection Members

			internal override bool MultipleParentType()
			{
				return true;
			}

			#endregion

			#region Create Member
			protected internal override DataObjectBase CreateMember(DataRow dr)
			{
				// The ID column must hold Guid text, otherwise the Guid constructor throws and no
				// member is made.
				Guid id = new Guid(dr[IdentificationColumn()].ToString());
				SettingDataType objMember = Root().Factory.CreateSettingDataType(id,this, IsReadOnly);
				if (objMember != null)
				{
					// Only members that are neither valid nor checked out are refreshed from the
					// row.
					if (!objMember.IsValid && ! objMember.IsCheckedout)
					{
						objMember.Refresh(dr);
					}
					try
					{
						// Unlike the other collections here, status comes from the constant 0 cast
						// to EObjectStatus, not from a StampStatus column.
						int intStatus = 0;
						EObjectStatus stat = (EObjectStatus) intStatus;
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

            #region IDataObjectCollection Members

            internal override bool CheckoutEnabled()
			{
				return false;
			}

			#endregion
            #region IDataObjectCollectionFrame Members
			public SettingDataType Add()
			{
				// Generates a new Guid for the member.
				return Add(System.Guid.NewGuid());
			}
			public SettingDataType Add(Guid id)
			{
				OnAccess();
				SettingDataType objReturn = null;
				if (!IsReadOnly)
				{
					SettingDataType objMember = Root().Factory.CreateSettingDataType(id, this, IsReadOnly);
					if (objMember != null)
					{
						// The new member is marked New and Initializing before PostInitialize,
						// then added under its ID.
						objMember.InitStatus(EObjectStatus.New | EObjectStatus.Initializing, true);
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
