/*
 * Provides typed data collections for visual framework status bar item types and status bar items,
 * plus history records for visual framework roles, preferred roles and a version-keyed set of
 * registered role permission histories. The two status bar collections sit on DataCollectionBase.
 * Their members live in m_diction keyed by Guid, are built from data rows through the root's
 * Factory in CreateMember or created new by Add, and are read through Guid, position, name and
 * (for types) enum indexers. The permission history set must receive Init with a root and parent
 * before use; Init loads one entry per stored history row, keyed by StampVersion. The role history
 * classes fill their fields from a row in RefreshMember and load themselves on first property
 * read.
 */
using System;
using System.Data;

using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.General;
using AlnoLix.Tools;
using AlnoLix.Tools.Help;
using AlnoLix.SSOAuthentication;

namespace AlnoLix.Tree
{
#pragma warning disable 693

	#region VisualFrameworkStatusBarItemTypes implementaion

		/// <summary>
		/// Collection for holding VisualFrameworkStatusBarItemType objects
		/// Generated from VisualFrameworkStatusBarItemTypes schema.
		/// </summary>
		public class VisualFrameworkStatusBarItemTypes : DataCollectionBase
		{
			#region Constructors

			/// <summary>
			/// Parent and ReadOnly go straight to the base; IsReadOnly later decides whether Add
			/// throws, and it is passed on to each member the factory creates.
			/// </summary>
			internal protected VisualFrameworkStatusBarItemTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
			{
			}

			#endregion

			#region Properties

			/// <summary>
			/// Looks up a member by its Guid identification. A missing key gives null, unless the
			/// root's IndexerThrowsException is set, in which case
			/// MemberDoesNotExistOrIsNotAccessibleException is thrown naming the object type and
			/// key.
			/// </summary>
			public VisualFrameworkStatusBarItemType this[Guid key]
			{
				get 
				{ 
					CheckTimeStamp();

					OnAccess();

					object obj = m_diction[key];

					if (obj==null && this.Root().IndexerThrowsException) 
					{
                        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
					}

					return (VisualFrameworkStatusBarItemType) obj;
				}
			}

		
			/// <summary>
			/// Returns the member at a position. Without an order list the position is counted
			/// along the enumeration, so index 2 returns the third member visited, and an index
			/// past the end or below zero gives null. With an order list, the position maps to a
			/// Guid that is resolved through the Guid indexer.
			/// </summary>
			public VisualFrameworkStatusBarItemType this[int Index]
			{
				get
				{
					int found=-1;
					VisualFrameworkStatusBarItemTypesEnumerator enumer = null;
					VisualFrameworkStatusBarItemType obj = null;
					if (m_orderlist == null) 
					{
						enumer = this.GetEnumerator();
						while(enumer.MoveNext())
						{
							found++;
							obj = enumer.Current;
							if (found == Index)
							{
								return obj;
							}
						}
					}
					else
					{
						// When the index lies beyond the order list, any member in m_diction that
						// is not yet listed is appended at the next free position. Example: two
						// listed members and a third only in the dictionary; asking for index 2
						// appends the third at position 2 and returns it.
						if (Index >= m_orderlist.Count)
						{
							DataObjectBase member = null;
							Guid id;
							foreach (System.Collections.DictionaryEntry de in m_diction)
							{
								member = (DataObjectBase)de.Value;
								id = member.Identification();
								
								if(!m_orderlist.ContainsValue(id))
								{
									m_orderlist.Add(m_orderlist.Count,member.Identification());
								}
							}
						}

						Guid key;
						// An index still past the end after appending falls through to null; a
						// listed Guid goes through this[Guid], so a listed but absent member can
						// still throw when IndexerThrowsException is set.
						if (Index < m_orderlist.Count)
						{
							key=m_orderlist[Index];
							return this[key];
						}

					}
					return null;
				}
			}

			/// <summary>
			/// Obtains the enumerator for this collection.
			/// </summary>
			/// <remarks>
			/// Custom Enumerator used to iterate.
			/// </remarks>
            public VisualFrameworkStatusBarItemTypes.VisualFrameworkStatusBarItemTypesEnumerator GetEnumerator()
			{
				CheckTimeStamp();

				OnAccess();

				// Wraps the base enumerator so Current yields typed members rather than
				// DictionaryEntry values; foreach over the collection binds to this typed
				// enumerator.
				return new VisualFrameworkStatusBarItemTypesEnumerator(base.GetEnumerator());
			}

			/// <summary>
			/// Builds a read-only, parentless collection of trashed members that shares this
			/// collection's root and where clause and is flagged with m_isTrash. Non-null entries
			/// already held in m_trashcan are copied in by identification.
			/// </summary>
			public VisualFrameworkStatusBarItemTypes RummageTrashcan()
			{
				CheckTimeStamp();

				OnAccess();

				VisualFrameworkStatusBarItemTypes col;
				col = new VisualFrameworkStatusBarItemTypes(null, true);
				col.m_isTrash = true;
				col.Root(this.Root());
				col.m_WhereClause = this.m_WhereClause;
				VisualFrameworkStatusBarItemType visualframeworkstatusbaritemtype;
				foreach(object o in m_trashcan) 
				{
					visualframeworkstatusbaritemtype = (VisualFrameworkStatusBarItemType) ((System.Collections.DictionaryEntry) o).Value;

					if (visualframeworkstatusbaritemtype != null)
					{
						col.m_diction.Add(visualframeworkstatusbaritemtype.Identification(),visualframeworkstatusbaritemtype);
					}
				}

				// When nothing is cached, the trash collection loads itself with Refresh(true),
				// and each loaded member is stored back into m_trashcan under its identification
				// so a later call finds them without loading again. A load failure is logged and
				// treated as empty.
				if (col.Count==0) 
				{
					try	
					{
						col.Refresh( true );

						foreach ( DataObjectBase obj in col )
						{
							m_trashcan[ obj.Identification() ] = obj;
						}
					}
					catch( Exception ex )
					{
						LOG.WriteError( ex );
					}
				}

				// Callers get null, not an empty collection, when there is no trash.
				if (col.Count >0)
				{
					return col;
				}
				else
				{
					return null;
				}
			}
	
			/// <summary>
			/// Returns a VisualFrameworkStatusBarItemType object from the collection by object name. 
			/// Indexer to collection.
			/// </summary>
			/// <remarks>
			/// This method enumerates the collection to find the matching object.
			/// </remarks>
			public VisualFrameworkStatusBarItemType this[string memberName]
			{
				// Name lookup is case-insensitive; a miss gives null or
				// MemberDoesNotExistOrIsNotAccessibleException, by the same IndexerThrowsException
				// rule as the Guid indexer.
				get 
				{
					CheckTimeStamp();

					OnAccess();

					VisualFrameworkStatusBarItemType visualframeworkstatusbaritemtype = Name(memberName);

					if (visualframeworkstatusbaritemtype==null && this.Root().IndexerThrowsException)
					{
                        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
					}

					return visualframeworkstatusbaritemtype;
				}
			}

			/// <summary>
			/// True when Name finds a member; a null name always gives false.
			/// </summary>
			public bool ContainsName(string name)
			{
				return (Name(name)!=null?true:false);
			}

			/// <summary>
			/// Scans in enumeration order and returns the first member whose Name matches after
			/// both sides are upper-cased, so "Clock" and "CLOCK" match. Members with a null Name
			/// are skipped; a null argument returns null without scanning.
			/// </summary>
			private VisualFrameworkStatusBarItemType Name(string membername) 
			{
				if (membername == null)
				{
					return null;
				}

				VisualFrameworkStatusBarItemType visualframeworkstatusbaritemtype = null;
                VisualFrameworkStatusBarItemTypes.VisualFrameworkStatusBarItemTypesEnumerator enumerator = this.GetEnumerator();
				while( enumerator.MoveNext() ) 
				{
					visualframeworkstatusbaritemtype = enumerator.Current;

					if ( visualframeworkstatusbaritemtype != null && visualframeworkstatusbaritemtype.Name != null && visualframeworkstatusbaritemtype.Name.ToUpper().Equals(membername.ToUpper() ) )
					{
						return visualframeworkstatusbaritemtype;
					}
				}

				return null;
			}

			/// <summary>
			/// Returns a VisualFrameworkStatusBarItemType object from the collection, given an
			/// Enum key with we can get the GUID key.
			/// </summary>
			public VisualFrameworkStatusBarItemType this[EVisualFrameworkStatusBarItemType enumKey] 
			{
				get 
				{
					// The enum value is turned into its Guid by GetEnumID and then resolved by the
					// Guid indexer, so missing members follow the IndexerThrowsException rule
					// there.
					Guid g = VisualFrameworkStatusBarItemType.GetEnumID( enumKey );
					return this[g];
				}
			}
	
			#endregion

			// For CollectionBaseClass
			public override string ObjectType()
			{
				// This type name is passed to the exceptions thrown by the indexers and Add.
				return "VisualFrameworkStatusBarItemType";
			}
	
			internal override string IdentificationColumn()
			{
				// The data row column read as the member's Guid in CreateMember.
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

			/// <summary>
			/// Item types return false here, while status bar items return true.
			/// </summary>
			internal override bool CheckoutEnabled()
			{
				return false;
			}

			/// <summary>
			/// Makes a member from a data row: the ID column is parsed as a Guid and handed to the
			/// factory with this collection and its read-only flag. The row's values are applied
			/// only when the factory's object is not yet valid and not checked out, so a valid or
			/// checked-out member is not overwritten from the row.
			/// </summary>
			protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
			{
				Guid id = new Guid( dr[ IdentificationColumn() ].ToString() );

				VisualFrameworkStatusBarItemType visualframeworkstatusbaritemtype = this.Root().Factory.CreateVisualFrameworkStatusBarItemType(id,this, this.IsReadOnly);
				if (visualframeworkstatusbaritemtype!=null && !visualframeworkstatusbaritemtype.IsValid && !visualframeworkstatusbaritemtype.IsCheckedout)
				{
					visualframeworkstatusbaritemtype.Refresh(dr);
				}

                try
                {
                    // Rows of this type are always given the New status here; if InitStatus or
                    // PostInitialize throws, the exception is discarded and the member is still
                    // returned.
                    AlnoLix.ServerAPI.Database.EObjectStatus objectStatus = EObjectStatus.New;


                    visualframeworkstatusbaritemtype.InitStatus(objectStatus, false);
                    visualframeworkstatusbaritemtype.PostInitialize();
                }
                catch (Exception)
                { }

				return visualframeworkstatusbaritemtype;
			}

			#region Methods
			/// <summary>
			/// Adds a member under a freshly generated Guid.
			/// </summary>
			public VisualFrameworkStatusBarItemType Add()
			{
				return this.Add( System.Guid.NewGuid() );
			}

			/// <summary>
			/// Creates a member with the given Guid. On a read-only collection
			/// CollectionIsReadOnlyException is thrown; if the factory returns null, nothing is
			/// added and null is returned. The member is marked New before PostInitialize runs and
			/// is only then put into the collection.
			/// </summary>
			public VisualFrameworkStatusBarItemType Add(System.Guid id)
			{
				this.OnAccess();

				VisualFrameworkStatusBarItemType visualframeworkstatusbaritemtype = null;

				if (!this.IsReadOnly)
				{
					visualframeworkstatusbaritemtype = this.Root().Factory.CreateVisualFrameworkStatusBarItemType(id,this, this.IsReadOnly);
					if (visualframeworkstatusbaritemtype!=null)
					{
						visualframeworkstatusbaritemtype.InitStatus(EObjectStatus.New, true);
						visualframeworkstatusbaritemtype.PostInitialize();
						this.AddMemberToCollection(visualframeworkstatusbaritemtype);
					}

				}
				else
				{
                    throw new CollectionIsReadOnlyException(this.ObjectType());
				}

				return visualframeworkstatusbaritemtype;
			}
	
			#endregion

			#region Enumerator
			/// <summary>
			/// Thin typed wrapper: MoveNext and Reset pass through, and Current unwraps the Value
			/// of a DictionaryEntry, so the underlying enumerator must yield DictionaryEntry items.
			/// </summary>
			public class VisualFrameworkStatusBarItemTypesEnumerator
			{
				private System.Collections.IEnumerator baseEnumerator;
				public VisualFrameworkStatusBarItemTypesEnumerator(System.Collections.IEnumerator baseEnum)
				{
					this.baseEnumerator = baseEnum;					
				}						

				public bool MoveNext()
				{
					return this.baseEnumerator.MoveNext();
				}

				public VisualFrameworkStatusBarItemType Current
				{
					get
					{
						object current = this.baseEnumerator.Current;
						return (VisualFrameworkStatusBarItemType) ((System.Collections.DictionaryEntry) current).Value;
					}
				}

				public void Reset()
				{
					this.baseEnumerator.Reset();
				}
			}
			#endregion
		} // VisualFrameworkStatusBarItemTypes

	#endregion //VisualFrameworkStatusBarItemTypes

	#region VisualFrameworkStatusBarItems implementaion

		/// <summary>
		/// Collection for holding VisualFrameworkStatusBarItem objects
		/// Generated from VisualFrameworkStatusBarItems schema.
		/// </summary>
		public class VisualFrameworkStatusBarItems : DataCollectionBase
		{
			#region Constructors

			internal protected VisualFrameworkStatusBarItems(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
			{
			}

			#endregion

			#region Properties

			/// <summary>
			/// Same Guid lookup as the item type collection: null for a missing key unless
			/// IndexerThrowsException makes it throw.
			/// </summary>
			public VisualFrameworkStatusBarItem this[Guid key]
			{
				get 
				{ 
					CheckTimeStamp();

					OnAccess();

					object obj = m_diction[key];

					if (obj==null && this.Root().IndexerThrowsException) 
					{
                        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
					}

					return (VisualFrameworkStatusBarItem) obj;
				}
			}

		
			/// <summary>
			/// Position lookup as in the item type collection: an enumeration count without an
			/// order list, otherwise order list positions, with unlisted dictionary members
			/// appended when the index is past the list.
			/// </summary>
			public VisualFrameworkStatusBarItem this[int Index]
			{
				get
				{
					int found=-1;
					VisualFrameworkStatusBarItemsEnumerator enumer = null;
					VisualFrameworkStatusBarItem obj = null;
					if (m_orderlist == null) 
					{
						enumer = this.GetEnumerator();
						while(enumer.MoveNext())
						{
							found++;
							obj = enumer.Current;
							if (found == Index)
							{
								return obj;
							}
						}
					}
					else
					{
						if (Index >= m_orderlist.Count)
						{
							DataObjectBase member = null;
							Guid id;
							foreach (System.Collections.DictionaryEntry de in m_diction)
							{
								member = (DataObjectBase)de.Value;
								id = member.Identification();
								
								if(!m_orderlist.ContainsValue(id))
								{
									m_orderlist.Add(m_orderlist.Count,member.Identification());
								}
							}
						}

						Guid key;
						if (Index < m_orderlist.Count)
						{
							key=m_orderlist[Index];
							return this[key];
						}

					}
					return null;
				}
			}

			/// <summary>
			/// Obtains the enumerator for this collection.
			/// </summary>
			/// <remarks>
			/// Custom Enumerator used to iterate.
			/// </remarks>
            public VisualFrameworkStatusBarItems.VisualFrameworkStatusBarItemsEnumerator GetEnumerator()
			{
				CheckTimeStamp();

				OnAccess();

				return new VisualFrameworkStatusBarItemsEnumerator(base.GetEnumerator());
			}

			/// <summary>
			/// Returns a read-only trash collection built from cached m_trashcan entries, or loaded
			/// from the store and cached when none are held; null when it is still empty.
			/// </summary>
			public VisualFrameworkStatusBarItems RummageTrashcan()
			{
				CheckTimeStamp();

				OnAccess();

				VisualFrameworkStatusBarItems col;
				col = new VisualFrameworkStatusBarItems(null, true);
				col.m_isTrash = true;
				col.Root(this.Root());
				col.m_WhereClause = this.m_WhereClause;
				VisualFrameworkStatusBarItem visualframeworkstatusbaritem;
				foreach(object o in m_trashcan) 
				{
					visualframeworkstatusbaritem = (VisualFrameworkStatusBarItem) ((System.Collections.DictionaryEntry) o).Value;

					if (visualframeworkstatusbaritem != null)
					{
						col.m_diction.Add(visualframeworkstatusbaritem.Identification(),visualframeworkstatusbaritem);
					}
				}

				if (col.Count==0) 
				{
					try	
					{
						col.Refresh( true );

						foreach ( DataObjectBase obj in col )
						{
							m_trashcan[ obj.Identification() ] = obj;
						}
					}
					catch( Exception ex )
					{
						LOG.WriteError( ex );
					}
				}

				if (col.Count >0)
				{
					return col;
				}
				else
				{
					return null;
				}
			}
	
			/// <summary>
			/// Returns a VisualFrameworkStatusBarItem object from the collection by object name. 
			/// Indexer to collection.
			/// </summary>
			/// <remarks>
			/// This method enumerates the collection to find the matching object.
			/// </remarks>
			public VisualFrameworkStatusBarItem this[string memberName]
			{
				get 
				{
					CheckTimeStamp();

					OnAccess();

					VisualFrameworkStatusBarItem visualframeworkstatusbaritem = Name(memberName);

					if (visualframeworkstatusbaritem==null && this.Root().IndexerThrowsException)
					{
                        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
					}

					return visualframeworkstatusbaritem;
				}
			}

			public bool ContainsName(string name)
			{
				return (Name(name)!=null?true:false);
			}

			/// <summary>
			/// Case-insensitive first match by upper-cased Name; a null name on either side gives
			/// no match.
			/// </summary>
			private VisualFrameworkStatusBarItem Name(string membername) 
			{
				if (membername == null)
				{
					return null;
				}

				VisualFrameworkStatusBarItem visualframeworkstatusbaritem = null;
                VisualFrameworkStatusBarItems.VisualFrameworkStatusBarItemsEnumerator enumerator = this.GetEnumerator();
				while( enumerator.MoveNext() ) 
				{
					visualframeworkstatusbaritem = enumerator.Current;

					if ( visualframeworkstatusbaritem != null && visualframeworkstatusbaritem.Name != null && visualframeworkstatusbaritem.Name.ToUpper().Equals(membername.ToUpper() ) )
					{
						return visualframeworkstatusbaritem;
					}
				}

				return null;
			}

			#endregion

			// For CollectionBaseClass
			public override string ObjectType()
			{
				return "VisualFrameworkStatusBarItem";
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

			/// <summary>
			/// Unlike item types, status bar items report checkout as enabled.
			/// </summary>
			internal override bool CheckoutEnabled()
			{
				return true;
			}

			/// <summary>
			/// Casts the base parent to VisualFramework; a parent of another type throws
			/// InvalidCastException on read.
			/// </summary>
			internal VisualFramework Parent
			{
				get { return (VisualFramework)(object)this.m_Parent; }
			}

			/// <summary>
			/// Same row-to-member path as for item types, except that the status comes from the
			/// row.
			/// </summary>
			protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
			{
				Guid id = new Guid( dr[ IdentificationColumn() ].ToString() );

				VisualFrameworkStatusBarItem visualframeworkstatusbaritem = this.Root().Factory.CreateVisualFrameworkStatusBarItem(id,this, this.IsReadOnly);
				if (visualframeworkstatusbaritem!=null && !visualframeworkstatusbaritem.IsValid && !visualframeworkstatusbaritem.IsCheckedout)
				{
					visualframeworkstatusbaritem.Refresh(dr);
				}
				try
				{
					// StampStatus is read as an integer and cast to EObjectStatus. If the column
					// is missing or holds DBNull, the conversion throws, InitStatus and
					// PostInitialize are skipped, and the member is returned without them.
					EObjectStatus objectStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					visualframeworkstatusbaritem.InitStatus(objectStatus, false);
					visualframeworkstatusbaritem.PostInitialize();
				}
				catch (Exception)
				{}
				return visualframeworkstatusbaritem;
			}

			#region Methods
			public VisualFrameworkStatusBarItem Add()
			{
				return this.Add( System.Guid.NewGuid() );
			}

			/// <summary>
			/// Read-only collections throw CollectionIsReadOnlyException; a null from the factory
			/// is returned without adding anything.
			/// </summary>
			public VisualFrameworkStatusBarItem Add(System.Guid id)
			{
				this.OnAccess();

				VisualFrameworkStatusBarItem visualframeworkstatusbaritem = null;

				if (!this.IsReadOnly)
				{
					visualframeworkstatusbaritem = this.Root().Factory.CreateVisualFrameworkStatusBarItem(id,this, this.IsReadOnly);
					if (visualframeworkstatusbaritem!=null)
					{
						visualframeworkstatusbaritem.InitStatus(EObjectStatus.New, true);
						// The new item is tied to the owning framework by copying the parent's
						// identification into IDVisualFramework, before PostInitialize and before
						// it joins the collection.
						visualframeworkstatusbaritem.IDVisualFramework = this.m_Parent.Identification();
						visualframeworkstatusbaritem.PostInitialize();
						this.AddMemberToCollection(visualframeworkstatusbaritem);
					}

				}
				else
				{
                    throw new CollectionIsReadOnlyException(this.ObjectType());
				}

				return visualframeworkstatusbaritem;
			}
	
			#endregion

			#region Enumerator
			/// <summary>
			/// Unwraps DictionaryEntry values into typed items, like the item type enumerator.
			/// </summary>
			public class VisualFrameworkStatusBarItemsEnumerator
			{
				private System.Collections.IEnumerator baseEnumerator;
				public VisualFrameworkStatusBarItemsEnumerator(System.Collections.IEnumerator baseEnum)
				{
					this.baseEnumerator = baseEnum;					
				}						

				public bool MoveNext()
				{
					return this.baseEnumerator.MoveNext();
				}

				public VisualFrameworkStatusBarItem Current
				{
					get
					{
						object current = this.baseEnumerator.Current;
						return (VisualFrameworkStatusBarItem) ((System.Collections.DictionaryEntry) current).Value;
					}
				}

				public void Reset()
				{
					this.baseEnumerator.Reset();
				}
			}
			#endregion
		} // VisualFrameworkStatusBarItems

	#endregion //VisualFrameworkStatusBarItems

    #region VisualFrameworkRoleHistory implementation
		/// <summary>
		/// VisualFrameworkRoleHistory implementation
		/// Generated from VisualFrameworkRoleHistory schema.
		/// </summary>
		public class VisualFrameworkRoleHistory : HistoryBase
		{
			#region Fields

			/// <summary>
			/// Snapshot fields for one historical version of a role record, filled only by
			/// RefreshMember.
			/// </summary>
			private Guid m_ID;
			private Guid m_IDProjectOrModel;
			private string m_Name;
			private string m_Description;
			/// <summary>
			/// ChildOrder starts at DoubleValue.DefaultValue and is cleared with SetNull when the
			/// row holds DBNull.
			/// </summary>
			private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);

			#endregion

			#region Constructors

			internal VisualFrameworkRoleHistory(DataObjectBase Parent) : base(Parent)  {}

			#endregion

			#region Properties

			/// <summary>
			/// Copies one history row into the fields. ID and IDProjectOrModel go through
			/// DWConvertion.ToGuid; Name is cast directly, so a DBNull name throws
			/// InvalidCastException; Description becomes null and ChildOrder is set to null when
			/// their columns hold DBNull.
			/// </summary>
			internal override void RefreshMember(System.Data.DataRow dr)
			{
				m_ID = DWConvertion.ToGuid(dr["ID"]);

				m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);

				m_Name = (string)dr["Name"];

				if (!(dr["Description"] is DBNull))
					m_Description = (string)dr["Description"];
				else
					m_Description=null;

				if (!(dr["ChildOrder"] is DBNull))
					m_ChildOrder.Value = Convert.ToDouble(dr["ChildOrder"]);
				else
					m_ChildOrder.SetNull();
			}

			/// <summary>
			/// Each getter calls GetMembers first while Loaded is false, so the first read of any
			/// property loads the record.
			/// </summary>
			public Guid ID
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_ID;
				}
			}

			public Guid IDProjectOrModel
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_IDProjectOrModel;
				}
			}

			public string Name
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_Name;
				}
			}

			public string Description
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_Description;
				}
			}

			public DoubleValue ChildOrder
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_ChildOrder;
				}
			}
	
			#endregion 
		}
		#endregion //VisualFrameworkRoleHistory

	#region VisualFrameworkRegisterredRolePermissionHistories implementation

		/// <summary>
		/// History list of role permission records for one parent object, held in the
		/// DictionaryBase store and keyed by StampVersion.
		/// </summary>
		public class VisualFrameworkRegisterredRolePermissionHistories : System.Collections.DictionaryBase
		{
			/// <summary>
			/// Set to this object, so adds and lookups go through DictionaryBase's IDictionary
			/// implementation into its inner Hashtable.
			/// </summary>
			private System.Collections.IDictionary m_diction;
			private Root m_Root;
			private DataObjectBase m_Parent;

			internal VisualFrameworkRegisterredRolePermissionHistories()
			{
				m_diction = this;
			}

			/// <summary>
			/// Takes a long, but keys are looked up as int: a value outside the int range returns
			/// false without casting, so 3000000000 gives false, while 7 looks up key 7.
			/// </summary>
			public bool Contains(long key)
			{
				return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
			}

			public void Clear()
			{
			}

			/// <summary>
			/// Must be called before the collection is used: it stores the root, keeps any earlier
			/// parent when null is passed, then loads members if the collection is empty.
			/// </summary>
			public void Init(Root root,DataObjectBase Parent)
			{
				m_Root = root;
				if (Parent != null)
				{
					m_Parent = Parent;
				}
				InitializeCollection();
			}

			/// <summary>
			/// Loads only when empty, so a second Init on a filled collection leaves it as it is
			/// and returns false.
			/// </summary>
			protected virtual bool InitializeCollection() 
			{
				if (this.Count == 0) 
				{
					GetMembers();
					return true;
				}
				return false;
			}

			// Begin methods
			private void GetMembers() 
			{
				try
				{
					// Asks the root's data layer for this parent's history rows by object type and
					// upper-cased identification string. Each row becomes a member through
					// CreateMember, and non-null members are added under their StampVersion, so
					// two rows with one version make Add throw ArgumentException. Any failure
					// reaches the caller of Init.
					DataTable dt = m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper() );
					VisualFrameworkRegisterredRolePermissionHistory visualframeworkregisterredrolepermissionhistory = null;
					foreach ( DataRow dr in dt.Rows ) 
					{
						visualframeworkregisterredrolepermissionhistory = this.CreateMember(dr);
						if (visualframeworkregisterredrolepermissionhistory != null)
						{
							this.AddMemberToCollection(visualframeworkregisterredrolepermissionhistory);
						}
					}
				}
				catch (Exception ex)
				{
					throw ex;
				}
			}

			internal void AddMemberToCollection(VisualFrameworkRegisterredRolePermissionHistory Obj)
			{
				// The key is the stamp version, which Contains and GetHistoryByVersion rely on.
				m_diction.Add(Obj.StampVersion, Obj);
			}

			/// <summary>
			/// The position follows the dictionary's enumeration order, which for a Hashtable is
			/// not tied to version or time; an index out of range gives null.
			/// </summary>
			public VisualFrameworkRegisterredRolePermissionHistory this[int index] 
			{
				get 
				{
					int found=-1;
					VisualFrameworkRegisterredRolePermissionHistoriesEnumerator enumer = null;
					VisualFrameworkRegisterredRolePermissionHistory obj = null;

					enumer = this.GetEnumerator();
					while(enumer.MoveNext()) 
					{
						found++;
						obj = enumer.Current;
						if (found == index) 
						{
							return obj;
						}
					}
					return null;
				}
			} // this[int]


			/// <summary>
			/// Obtains the enumerator for this collection.
			/// </summary>
			/// <remarks>
			/// Custom Enumerator used to iterate.
			/// </remarks>
			private VisualFrameworkRegisterredRolePermissionHistoriesEnumerator GetEnumerator()
			{
				return new VisualFrameworkRegisterredRolePermissionHistoriesEnumerator(base.GetEnumerator());
			}

			/// <summary>
			/// Returns a VisualFrameworkRegisterredRolePermissionHistory object from the collection by object Timestamp. 
			/// Indexer to collection.
			/// </summary>
			/// <remarks>
			/// This method enumerates the collection to find the matching object.
			/// </remarks>
			public VisualFrameworkRegisterredRolePermissionHistory this[ System.DateTime Index ]
			{
				get 
				{
					return this.TimeStamp(Index);
				}
			}

			/// <summary>
			/// designed to return a persistent object depending on its TimeStamp
			/// </summary>
			private VisualFrameworkRegisterredRolePermissionHistory TimeStamp(System.DateTime TimeStamp)
			{
				// Linear scan returning the first history whose StampTime equals the given
				// DateTime exactly, ticks included; null when none match.
				VisualFrameworkRegisterredRolePermissionHistory visualframeworkregisterredrolepermissionhistory = null;
				VisualFrameworkRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
				while( enumerator.MoveNext()) 
				{
					visualframeworkregisterredrolepermissionhistory = enumerator.Current;
					if(visualframeworkregisterredrolepermissionhistory != null)
					{
						if (visualframeworkregisterredrolepermissionhistory.StampTime.Equals(TimeStamp))
						{
							return visualframeworkregisterredrolepermissionhistory;
						}
					}
				}
				return null;
			} // TimeStamp

			/// <summary>
			/// Finds the history with the given StampVersion by scanning rather than by key lookup;
			/// null when absent.
			/// </summary>
			public VisualFrameworkRegisterredRolePermissionHistory GetHistoryByVersion(int Version)
			{
				VisualFrameworkRegisterredRolePermissionHistory visualframeworkregisterredrolepermissionhistory = null;
				VisualFrameworkRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
				while( enumerator.MoveNext()) 
				{
					visualframeworkregisterredrolepermissionhistory = enumerator.Current;
					if (visualframeworkregisterredrolepermissionhistory.StampVersion == Version)
					{
						return visualframeworkregisterredrolepermissionhistory;
					}
				}
				return null;
			}

			#region Methods

			/// <summary>
			/// Asks the root's factory for an empty history bound to the root and parent and, if
			/// one is returned, fills its stamp from the row with RefreshStamp; a null from the
			/// factory is passed back and skipped by GetMembers.
			/// </summary>
			protected internal VisualFrameworkRegisterredRolePermissionHistory CreateMember(System.Data.DataRow dr)
			{
				VisualFrameworkRegisterredRolePermissionHistory visualframeworkregisterredrolepermissionhistory = m_Root.Factory.CreateVisualFrameworkRegisterredRolePermissionHistory(m_Root, this.m_Parent);
				if (visualframeworkregisterredrolepermissionhistory != null)
				{
					visualframeworkregisterredrolepermissionhistory.RefreshStamp(dr);
				}
				return visualframeworkregisterredrolepermissionhistory;
			}

	
			#endregion

			#region Enumerator
			/// <summary>
			/// Unwraps DictionaryEntry values into typed histories for the scans above.
			/// </summary>
			public class VisualFrameworkRegisterredRolePermissionHistoriesEnumerator
			{
				private System.Collections.IEnumerator baseEnumerator;
				public VisualFrameworkRegisterredRolePermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
				{
					this.baseEnumerator = baseEnum;					
				}						

				public bool MoveNext()
				{
					return this.baseEnumerator.MoveNext();
				}

				public VisualFrameworkRegisterredRolePermissionHistory Current
				{
					get
					{
						object current = this.baseEnumerator.Current;
						return (VisualFrameworkRegisterredRolePermissionHistory) ((System.Collections.DictionaryEntry) current).Value;
					}
				}

				public void Reset()
				{
					this.baseEnumerator.Reset();
				}
			} // VisualFrameworkRegisterredRolePermissionHistoriesEnumerator
			#endregion
		} // VisualFrameworkRegisterredRolePermissionHistories
	#endregion //VisualFrameworkRegisterredRolePermissionHistories implementaion

    #region VisualFrameworkPreferredRoleHistory implementation
		/// <summary>
		/// VisualFrameworkPreferredRoleHistory implementation
		/// Generated from VisualFrameworkPreferredRoleHistory schema.
		/// </summary>
		public class VisualFrameworkPreferredRoleHistory : HistoryBase
		{
			#region Fields

			/// <summary>
			/// Snapshot of one historical preferred role assignment; RefreshMember reads all four
			/// Guids through DWConvertion.ToGuid.
			/// </summary>
			private Guid m_ID;
			private Guid m_IDProjectOrModel;
			private Guid m_IDAuthorizationObject;
			private Guid m_IDRole;

			#endregion

			#region Constructors

			internal VisualFrameworkPreferredRoleHistory(DataObjectBase Parent) : base(Parent)  {}

			#endregion

			#region Properties

			internal override void RefreshMember(System.Data.DataRow dr)
			{
				m_ID = DWConvertion.ToGuid(dr["ID"]);

				m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);

				m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);

				m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			}

			/// <summary>
			/// As in the role history, each getter loads the record first while Loaded is false.
			/// </summary>
			public Guid ID
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_ID;
				}
			}

			public Guid IDProjectOrModel
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_IDProjectOrModel;
				}
			}

			public Guid IDAuthorizationObject
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_IDAuthorizationObject;
				}
			}

			public Guid IDRole
			{
				get
				{
					if (!this.Loaded) GetMembers();
					return m_IDRole;
				}
			}
	
			#endregion 
		}
		#endregion //VisualFrameworkPreferredRoleHistory
#pragma warning restore 693
}
