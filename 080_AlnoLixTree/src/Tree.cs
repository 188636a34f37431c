using System;
using System.Data;
using System.Data.SqlTypes;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.ComponentModel.Design;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Services;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Database.Session;
using AlnoLix.ServerAPI.Replication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// <para><include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/summary/node()' /></para>
	/// </summary>
	public class ReportingJoinedUser : DataObjectBase
	{
		/// <exclude/>
		internal const string CLASSNAME = "ReportingJoinedUser";

		/// <exclude/>
		internal const string OBJECT_TYPE = "ReportingJoinedUser";

		/// <exclude/>
		internal const bool OBJECTGROUP_SSO = false;

		/// <exclude/>
		internal const string MEMBER_ID = "ID";

		/// <exclude/>
		internal const string MEMBER_IDREPORTING = "IDReporting";

		/// <exclude/>
		internal const string MEMBER_IDORIGINALUSER = "IDOriginalUser";

		/// <exclude/>
		internal const string MEMBER_IDMAPPEDUSER = "IDMappedUser";

		/// <exclude/>
		private Guid m_ID;

		/// <exclude/>
		private Guid m_IDReporting;

		/// <exclude/>
		private Guid m_IDOriginalUser;

		/// <exclude/>
		private Guid m_IDMappedUser;

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_IDReporting
		{
			get
			{
				return MEMBER_IDREPORTING;
			}
		}

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_IDOriginalUser
		{
			get
			{
				return MEMBER_IDORIGINALUSER;
			}
		}

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_IDMappedUser
		{
			get
			{
				return MEMBER_IDMAPPEDUSER;
			}
		}
		#region DataMembers

		/// <exclude/>
		internal override StringCollection DataMembers()
		{
			StringCollection members = new StringCollection();
			members.Add(MEMBER_ID);
			members.Add(MEMBER_IDREPORTING);
			members.Add(MEMBER_IDORIGINALUSER);
			members.Add(MEMBER_IDMAPPEDUSER);
			return members;
		}

		#endregion

		/// <exclude/>
		protected internal ReportingJoinedUser( DataCollectionBase Parent, bool ReadOnly)
			:base(Parent, ReadOnly)
		{
		}

		/// <exclude/>
		public override Guid Identification()
		{
			return m_ID;
		}

		/// <exclude/>
		internal override void Identification( Guid ID)
		{
			m_ID = ID;
		}

		/// <exclude/>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		/// <exclude/>
		internal override bool IsSsoMember()
		{
			// This matches OBJECTGROUP_SSO being false.
			return false;
		}

		/// <exclude/>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// <para>Override this method if you have a member(s) that uniquely identify the object (authentication).</para>
		/// </summary>
		/// <returns>return value</returns>
		public override string IdentificationName()
		{
			// There is no natural key, so the object is identified only by its Guid.
			return string.Empty;
		}

		/// <summary>
		/// <para>Returns the object type.</para>
		/// </summary>
		/// <returns>The object type</returns>
		public override string ObjectType()
		{
			return "ReportingJoinedUser";
		}

		/// <summary>
		/// <para>Returns the object name object.</para>
		/// </summary>
		/// <returns>The object name</returns>
		public static string ObjectName()
		{
			return "ReportingJoinedUser";
		}

		/// <exclude/>
		protected override void RefreshCollections()
		{
			// This type owns no child collections, so there is nothing to refresh beyond the early
			// return for an unsaved object.
			if (ID == Guid.Empty) return;
		}

		/// <exclude/>
		protected override bool MakeNameUnique()
		{
			// There is no name to keep unique.
			return false;
		}

		/// <exclude/>
		protected internal override void Clear()
		{
			// The base state is cleared first. The ID field is not reset here, so the object keeps
			// its identity.
			base.Clear();

			m_IDReporting = Guid.Empty;
			m_IDOriginalUser = Guid.Empty;
			m_IDMappedUser = Guid.Empty;
		}

		/// <exclude/>
		internal override bool SupportLazyLoading() 
		{
			return false;
		} 

		/// <exclude/>
		internal override void RefreshMember(DataRow dr)
		{
			// Every Guid column is read through its string form. All four columns must be present
			// in the row.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDReporting = DWConvertion.ToGuid(dr[MEMBER_IDREPORTING].ToString());
			m_IDOriginalUser = DWConvertion.ToGuid(dr[MEMBER_IDORIGINALUSER].ToString());
			m_IDMappedUser = DWConvertion.ToGuid(dr[MEMBER_IDMAPPEDUSER].ToString());
		}

		/// <exclude/>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Values are placed by column name, not by position, so the table's column order does
			// not matter. Every data member must exist as a column in the table.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTING)] = m_IDReporting;
			arr[dt.Columns.IndexOf(MEMBER_IDORIGINALUSER)] = m_IDOriginalUser;
			arr[dt.Columns.IndexOf(MEMBER_IDMAPPEDUSER)] = m_IDMappedUser;
		}

		/// <exclude/>
		protected override void UpdateMemberFinished()
		{
		}

		/// <exclude/>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// Lazy loading is switched off for this type (see SupportLazyLoading), so every member
			// is already filled from the row.
			if (!IsValid && !(refresh)) return;
		}

		/// <exclude/>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <exclude/>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid object that is checked out or new is written. Any other state counts as
			// success, and with no child collections the recursive flag has no effect.
			if (IsValid) 
			{
				if (IsCheckedout || IsNew) 
				{
					// A failed Update is reported as false only when throwException lets Update
					// return instead of throwing.
					if (! Update( throwException)) return false;
				}
			}
			return true;
		}

		#region Properties
		/// <summary>
		/// <para>Gets the value of the data member ID.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/Property[@name="ID"]/value' />
		/// </value>
		/// <remarks>
		///		<para>The ID is used to identity a ReportingJoinedUser object without holding a reference to the ReportingJoinedUser itself.</para>
		/// </remarks>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <exclude/>
		public ReportingJoinedUsers Parent
		{
			get
			{
				OnAccess();
				return (ReportingJoinedUsers) m_Parent;
			}
		}

		/// <summary>
		/// <para>Gets the collection of ReportingJoinedUserHistory. Use this collection to fetch historical versions from the underlying database repository. The class ReportingJoinedUserHistory is a read-only DWDataObject.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/Property[@name="History"]/value' />
		/// </value>
		/// <remarks>
		/// </remarks>
		public ReportingJoinedUserHistories History
		{
			get
			{
				// Each access builds a new history collection from the factory. Nothing is cached,
				// so keep the returned instance when it is needed more than once.
				return this.Root().Factory.CreateReportingJoinedUserHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member IDReporting.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/Property[@name="ReportingID"]/value' />
		/// </value>
		/// <remarks>
		///		<para>Represents the value of the data member Reporting.ID.</para>
		/// </remarks>
		public Guid ReportingID
		{
			get
			{
				return m_IDReporting;
			}
			// The internal ID setter writes the field directly. It skips the access,
			// change-permission and root checks and does not mark the object changed.
			internal set
			{
				m_IDReporting = value;
			}
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member Reporting.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/Property[@name="Reporting"]/value' />
		/// </value>
		/// <remarks>
		///		<para> Use ReportingID to get or set the id (guid) of the Reporting and Reporting to get or set the Reporting itself.</para>
		/// </remarks>
		public Reporting Reporting
		{
			get
			{
				// The shared cache is tried first. On a miss, a detached collection (no parent,
				// same read-only flag) is loaded with a filter on the upper-case ID and then
				// indexed by that ID.
				if (m_IDReporting != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDReporting);
					if (obj is Reporting) return obj as Reporting;

					Reportings coll = this.Root().Factory.CreateReportings(null, this.IsReadOnly);
					coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDReporting.ToString().ToUpper() + "'");
					// If the referenced row does not exist, the result is null or an exception,
					// depending on the root's IndexerThrowsException.
					return coll[m_IDReporting];
				}
				else
				{
					// An unset reference (Guid.Empty) always throws here. Use ReportingID to test
					// for "no reference" without an exception.
					throw new EmptyMemberPropertyException(this.ObjectType(), Identification(), "Reporting");
				}
			}
			set
			{
				// The refresh before a write happens only when the root allows setters to refresh.
				// Otherwise the write goes onto the current in-memory values.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				// When CanChange refuses, the setter returns without an exception and the
				// reference stays unchanged.
				if (CanChange(true))
				{
					if (value != null)
					{
						// The referenced object must belong to the same root as this one. A
						// reference across roots throws and stores nothing.
						if (this.Root() == value.Root())
						{
							m_IDReporting = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						// A null reference is rejected. There is no way to clear the link through
						// this setter.
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("Reporting");
					}
					// The object is marked changed only after the ID was actually stored, so a
					// failed assignment leaves the change state untouched.
					SetChanged();
				}
			} 
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member IDOriginalUser.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/Property[@name="IDOriginalUserID"]/value' />
		/// </value>
		/// <remarks>
		///		<para>Represents the value of the data member AuthorizationObject.ID.</para>
		/// </remarks>
		public Guid IDOriginalUserID
		{
			get
			{
				return m_IDOriginalUser;
			}
			internal set
			{
				m_IDOriginalUser = value;
			}
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member AuthorizationObject.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/Property[@name="IDOriginalUser"]/value' />
		/// </value>
		/// <remarks>
		///		<para> Use IDOriginalUserID to get or set the id (guid) of the AuthorizationObject and IDOriginalUser to get or set the AuthorizationObject itself.</para>
		/// </remarks>
		public AuthorizationObject IDOriginalUser
		{
			get
			{
				// The same lookup rule holds: the cache first, then a detached collection filtered
				// by the upper-case ID. An empty ID throws.
				if (m_IDOriginalUser != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDOriginalUser);
					if (obj is AuthorizationObject) return obj as AuthorizationObject;

					AuthorizationObjects coll = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
					coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDOriginalUser.ToString().ToUpper() + "'");
					return coll[m_IDOriginalUser];
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), Identification(), "IDOriginalUser");
				}
			}
			set
			{
				// The same rules hold: an optional refresh, CanChange, no null, the same root, and
				// SetChanged only after the ID was stored.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDOriginalUser = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("IDOriginalUser");
					}
					SetChanged();
				}
			} 
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member IDMappedUser.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/Property[@name="IDMappedUserID"]/value' />
		/// </value>
		/// <remarks>
		///		<para>Represents the value of the data member AuthorizationObject.ID.</para>
		/// </remarks>
		public Guid IDMappedUserID
		{
			get
			{
				return m_IDMappedUser;
			}
			internal set
			{
				m_IDMappedUser = value;
			}
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member AuthorizationObject.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ReportingJoinedUser"]/Property[@name="IDMappedUser"]/value' />
		/// </value>
		/// <remarks>
		///		<para> Use IDMappedUserID to get or set the id (guid) of the AuthorizationObject and IDMappedUser to get or set the AuthorizationObject itself.</para>
		/// </remarks>
		public AuthorizationObject IDMappedUser
		{
			get
			{
				// The mapped user is resolved the same way as the original user, from the cache or
				// else from a detached collection filtered by ID.
				if (m_IDMappedUser != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDMappedUser);
					if (obj is AuthorizationObject) return obj as AuthorizationObject;

					AuthorizationObjects coll = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
					coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDMappedUser.ToString().ToUpper() + "'");
					return coll[m_IDMappedUser];
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), Identification(), "IDMappedUser");
				}
			}
			set
			{
				// The setter rules are the same as for IDOriginalUser.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDMappedUser = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("IDMappedUser");
					}
					SetChanged();
				}
			} 
		}

		#endregion
	}

	/// <summary>
	/// <para><include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermissions"]/summary/node()' /></para>
	/// </summary>
	public class RegisterredRolePermissions : DataCollectionBase
	{
		/// <exclude/>
		protected internal RegisterredRolePermissions( DataObjectBase Parent, bool ReadOnly)
			:base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// <para>Gets the value from a dictionary key (ID).</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermissions"]/Property[@name="KeyByGuid"]/value' />
		/// </value>
		/// <remarks>
		///		<para>An exception is thrown if the persistent object doesn't exist for the key.</para>
		/// </remarks>
		public RegisterredRolePermission this[ Guid key]
		{
			get
			{
				// The time stamp and access checks run before the dictionary read, so the lookup
				// sees current contents. A missing key gives null unless the root has
				// IndexerThrowsException set.
				CheckTimeStamp();
				OnAccess();

				object obj = m_diction[key];
				if ((obj == null) && (this.Root().IndexerThrowsException)) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (RegisterredRolePermission) obj;
			}
		}

		/// <summary>
		/// <para>Gets the RegisterredRolePermission by an index number.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermissions"]/Property[@name="KeyByIndex"]/value' />
		/// </value>
		/// <remarks>
		///		<para>An exception is thrown if the persistent RegisterredRolePermission doesn't exist for the key.</para>
		/// </remarks>
		public RegisterredRolePermission this[ int Index]
		{
			get
			{
				int i;
				RegisterredRolePermission obj = null;
				// With no order list, the position is the place in enumeration order. Each call
				// walks from the start, so a full index loop costs quadratic time.
				if (m_orderlist == null)
				{
					i = -1;
					RegisterredRolePermissionsEnumerator en = GetEnumerator();
					while (en.MoveNext())
					{
						i++;
						obj = en.Current;
						if (i == Index) return obj;
					}
				}
				else
				{
					DataObjectBase InternalObj;
					Guid InternalGuid;
					// Past the end of the order list, any dictionary members not yet in it are
					// appended in dictionary enumeration order, each under the next free position.
					// This lets an index reach members that were added after the order list was
					// built.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							InternalObj = (DataObjectBase) entry.Value;
							InternalGuid =InternalObj.Identification();
							if (!m_orderlist.ContainsValue(InternalGuid))
							{
								m_orderlist.Add(m_orderlist.Count, InternalObj.Identification());
							}
						}
					}
					// An index still out of range after the append, or a negative index, falls
					// through and returns null.
					if (Index < m_orderlist.Count)
					{
						InternalGuid = m_orderlist[Index];
						// The lookup goes through the Guid indexer, so a listed ID with no
						// dictionary member gives null or throws, depending on
						// IndexerThrowsException.
						return this[InternalGuid]; 
					}
				}

				return null;
			}
		}
		#region Typed Enumerator
		/// <summary>
		/// <para>Gets an enumerator that can iterate through the RegisterredRolePermissions collection.</para>
		/// </summary>
		/// <returns>
		/// <para>An System.Collections.Generic.IEnumerator that can be used to iterate through the collection.</para>
		/// </returns>
		public RegisterredRolePermissionsEnumerator GetEnumerator()
		{
			// Enumeration runs the same time-stamp and access checks as the indexers. Each new
			// enumerator reflects the state at the moment it was created.
			CheckTimeStamp();
			OnAccess();

			return new RegisterredRolePermissionsEnumerator(base.GetEnumerator());
		}

		/// <exclude/>
		public class RegisterredRolePermissionsEnumerator
		{
			private IEnumerator baseEnumerator;

			/// <exclude/>
			public RegisterredRolePermissionsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			/// <exclude/>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			/// <summary>
			/// <para>Gets the current item in the collection (a RegisterredRolePermission object).</para>
			/// </summary>
			public RegisterredRolePermission Current
			{
				get
				{
					object curobj = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items keyed by ID. The member
					// itself is the entry's Value.
					return (RegisterredRolePermission) ((DictionaryEntry) curobj).Value;
				}
			}

			/// <exclude/>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion

		#region Rummage into the trashcan

		/// <summary>
		/// <para>Gets a new collection of trashed objects filled with trashed members.</para>
		/// </summary>
		/// <returns>
		///		<para>A reference to the trashed RegisterredRolePermissions collection.</para>
		/// </returns>
		/// <remarks>
		///		<para>The object trash can is collecting all trashed objects.</para>
		///		<para>Hereby all members, which existed in-memory at the time this data collection was refreshed, are filled with their values and are put into order.</para>
		///		<para>The rummaged collection might contain more members than this collection because it is filled with all trashed and existing members at the time the collection was retrieved.</para>
		/// </remarks>
		public RegisterredRolePermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// The trash view is a separate read-only collection in the same root with the same
			// where clause. It is flagged as trash so that its Refresh reads trashed rows.
			RegisterredRolePermissions trash = new RegisterredRolePermissions(null, true);
			trash.m_isTrash = true;
			trash.Root(this.Root());
			trash.m_WhereClause = m_WhereClause;

			RegisterredRolePermission obj;
			// Null entries in the trash can are skipped, so only live trashed objects are copied.
			foreach (DictionaryEntry entry in m_trashcan)
			{
				obj = (RegisterredRolePermission)entry.Value;
				if (obj != null)
				{
					trash.m_diction.Add(obj.Identification(),obj);
				}
			}
			// Only when nothing is cached in memory is the repository asked. The fetched members
			// are written back into m_trashcan so that the next call can answer from memory.
			if (trash.Count == 0)
			{
				try
				{
					trash.Refresh(true);

					foreach (DataObjectBase member in trash)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(Exception ex)
				{
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			// An empty trash returns null, not an empty collection, so callers must check for
			// null.
			if (trash.Count == 0)
			{
				return null;
			}
			else
			{
				return trash;
			}
		}

		#endregion
	
		/// <summary>
		/// <para>Returns the object type.</para>
		/// </summary>
		/// <returns>
		/// <para>The object type of the containing collection.</para>
		/// </returns>
		public override string ObjectType()
		{
			return "RegisterredRolePermission";
		}

		/// <exclude/>
		internal override string IdentificationColumn()
		{
			return RegisterredRolePermission.MEMBER_ID;
		}

		/// <exclude/>
		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <exclude/>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <exclude/>
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		/// <exclude/>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column is parsed with the Guid constructor, so a value that is not a Guid
			// throws a FormatException before any member is created.
			Guid ID = new Guid(dr[IdentificationColumn()].ToString());
			RegisterredRolePermission rep = this.Root().Factory.CreateRegisterredRolePermission(ID, this, IsReadOnly);
			if (rep != null)
			{
				// The row is applied only to an instance that is not yet valid and not checked
				// out. This keeps local edits on a checked-out instance from being overwritten by
				// the database row.
				if  (!rep.IsValid && !rep.IsCheckedout )  rep.Refresh(dr);
			}
			// The status comes from the row's StampStatus column. Any exception in this block is
			// dropped, and the member is returned without the stamp status or post-initialisation.
			try
			{
			EObjectStatus stampStatus = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
			rep.InitStatus(stampStatus, false);
			rep.PostInitialize();
			}
			catch(Exception)
			{
			}
			return rep;
		}

		/// <summary>
		/// <para>Adds a new RegisterredRolePermission to the collection.</para>
		/// </summary>
		/// <returns>
		///		<para>Instance of the new added object.</para>
		/// </returns>
		public RegisterredRolePermission Add()
		{
			// Each call gets a fresh random identifier. Use Add(Guid) when the ID must be fixed in
			// advance.
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// <para>Adds a new RegisterredRolePermission to the collection.</para>
		/// </summary>
		/// <param name="id">
		///		<para>The forced identifier (Guid) of the object.</para>
		/// </param>
		/// <returns>
		///		<para>Instance of the new added object.</para>
		/// </returns>
		public RegisterredRolePermission Add(Guid id)
		{
			OnAccess();

			RegisterredRolePermission newrep = null;
			// Adding to a read-only collection always throws. The null return happens only when
			// the factory yields no instance.
			if (!this.IsReadOnly)
			{
				RegisterredRolePermission rep = this.Root().Factory.CreateRegisterredRolePermission(id, this, IsReadOnly);
				if (rep != null)
				{
					// New status is set before the parent link and before PostInitialize, so the
					// object is already marked as new when it is linked and added.
					rep.InitStatus(EObjectStatus.New, true);
					// The permission link is filled in only when this collection hangs under a
					// RepositoryRolePermission. In every other case it stays Guid.Empty until set,
					// and reading the RepositoryRolePermission property then throws.
					if (m_Parent is RepositoryRolePermission)  rep.RepositoryRolePermission = (RepositoryRolePermission) m_Parent;
					rep.PostInitialize();
					AddMemberToCollection(rep);
					newrep = rep;
				}
			} 
			else 
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return newrep;
		}
	}

	/// <summary>
	/// <para><include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermission"]/summary/node()' /></para>
	/// </summary>
	public class RegisterredRolePermission : DataObjectBase
	{
		/// <exclude/>
		internal const string CLASSNAME = "RegisterredRolePermission";

		/// <exclude/>
		internal const string OBJECT_TYPE = "RegisterredRolePermission";

		/// <exclude/>
		internal const bool OBJECTGROUP_SSO = false;

		/// <exclude/>
		internal const string MEMBER_ID = "ID";

		/// <exclude/>
		internal const string MEMBER_IDREPOSITORYROLEPERMISSION = "IDRepositoryRolePermission";

		/// <exclude/>
		internal const string MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";

		/// <exclude/>
		private Guid m_ID;

		/// <exclude/>
		private Guid m_IDRepositoryRolePermission;

		/// <exclude/>
		private Guid m_IDRegisterredApplication;

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_IDRepositoryRolePermission
		{
			get
			{
				return MEMBER_IDREPOSITORYROLEPERMISSION;
			}
		}

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_IDRegisterredApplication
		{
			get
			{
				return MEMBER_IDREGISTERREDAPPLICATION;
			}
		}
		#region DataMembers

		/// <exclude/>
		internal override StringCollection DataMembers()
		{
			StringCollection members = new StringCollection();
			members.Add(MEMBER_ID);
			members.Add(MEMBER_IDREPOSITORYROLEPERMISSION);
			members.Add(MEMBER_IDREGISTERREDAPPLICATION);
			return members;
		}

		#endregion

		/// <exclude/>
		protected internal RegisterredRolePermission( DataCollectionBase Parent, bool ReadOnly)
			:base(Parent, ReadOnly)
		{
		}

		/// <exclude/>
		public override Guid Identification()
		{
			return m_ID;
		}

		/// <exclude/>
		internal override void Identification( Guid ID)
		{
			m_ID = ID;
		}

		/// <exclude/>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		/// <exclude/>
		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <exclude/>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// <para>Override this method if you have a member(s) that uniquely identify the object (authentication).</para>
		/// </summary>
		/// <returns>return value</returns>
		public override string IdentificationName()
		{
			return string.Empty;
		}

		/// <summary>
		/// <para>Returns the object type.</para>
		/// </summary>
		/// <returns>The object type</returns>
		public override string ObjectType()
		{
			return "RegisterredRolePermission";
		}

		/// <summary>
		/// <para>Returns the object name object.</para>
		/// </summary>
		/// <returns>The object name</returns>
		public static string ObjectName()
		{
			return "RegisterredRolePermission";
		}

		/// <exclude/>
		protected override void RefreshCollections()
		{
			if (ID == Guid.Empty) return;
		}

		/// <exclude/>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <exclude/>
		protected internal override void Clear()
		{
			// The base state is cleared first. The ID is kept, and only the two references are
			// reset.
			base.Clear();

			m_IDRepositoryRolePermission = Guid.Empty;
			m_IDRegisterredApplication = Guid.Empty;
		}

		/// <exclude/>
		internal override bool SupportLazyLoading() 
		{
			return false;
		} 

		/// <exclude/>
		internal override void RefreshMember(DataRow dr)
		{
			// Both reference columns are read through their string form and must be present in the
			// row.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRepositoryRolePermission = DWConvertion.ToGuid(dr[MEMBER_IDREPOSITORYROLEPERMISSION].ToString());
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
		}

		/// <exclude/>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPOSITORYROLEPERMISSION)] = m_IDRepositoryRolePermission;
			arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)] = m_IDRegisterredApplication;
		}

		/// <exclude/>
		protected override void UpdateMemberFinished()
		{
		}

		/// <exclude/>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid && !(refresh)) return;
		}

		/// <exclude/>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <exclude/>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid) 
			{
				if (IsCheckedout || IsNew) 
				{
					if (! Update( throwException)) return false;
				}
			}
			return true;
		}

		#region Properties
		/// <summary>
		/// <para>Gets the value of the data member ID.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermission"]/Property[@name="ID"]/value' />
		/// </value>
		/// <remarks>
		///		<para>The ID is used to identity a RegisterredRolePermission object without holding a reference to the RegisterredRolePermission itself.</para>
		/// </remarks>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <exclude/>
		public RegisterredRolePermissions Parent
		{
			get
			{
				OnAccess();
				return (RegisterredRolePermissions) m_Parent;
			}
		}

		/// <summary>
		/// <para>Gets the collection of RegisterredRolePermissionHistory. Use this collection to fetch historical versions from the underlying database repository. The class RegisterredRolePermissionHistory is a read-only DWDataObject.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermission"]/Property[@name="History"]/value' />
		/// </value>
		/// <remarks>
		/// </remarks>
		public RegisterredRolePermissionHistories History
		{
			get
			{
				// A new history collection is created on every access. Keep the reference when it
				// is reused.
				return this.Root().Factory.CreateRegisterredRolePermissionHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member IDRepositoryRolePermission.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermission"]/Property[@name="RepositoryRolePermissionID"]/value' />
		/// </value>
		/// <remarks>
		///		<para>Represents the value of the data member RepositoryRolePermission.ID.</para>
		/// </remarks>
		public Guid RepositoryRolePermissionID
		{
			get
			{
				return m_IDRepositoryRolePermission;
			}
			internal set
			{
				m_IDRepositoryRolePermission = value;
			}
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member RepositoryRolePermission.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermission"]/Property[@name="RepositoryRolePermission"]/value' />
		/// </value>
		/// <remarks>
		///		<para> Use RepositoryRolePermissionID to get or set the id (guid) of the RepositoryRolePermission and RepositoryRolePermission to get or set the RepositoryRolePermission itself.</para>
		/// </remarks>
		public RepositoryRolePermission RepositoryRolePermission
		{
			get
			{
				// The cache is tried first, then a detached collection filtered by the upper-case
				// ID. An empty ID throws instead of returning null.
				if (m_IDRepositoryRolePermission != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDRepositoryRolePermission);
					if (obj is RepositoryRolePermission) return obj as RepositoryRolePermission;

					RepositoryRolePermissions reprolepermis = this.Root().Factory.CreateRepositoryRolePermissions(null, this.IsReadOnly);
					reprolepermis.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRepositoryRolePermission.ToString().ToUpper() + "'");
					return reprolepermis[m_IDRepositoryRolePermission];
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), Identification(), "RepositoryRolePermission");
				}
			}
			set
			{
				// The rules are the same as for the other reference setters: an optional refresh,
				// CanChange, no null, the same root, and SetChanged last.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDRepositoryRolePermission = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("RepositoryRolePermission");
					}
					SetChanged();
				}
			} 
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member IDRegisterredApplication.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermission"]/Property[@name="RegisterredApplicationID"]/value' />
		/// </value>
		/// <remarks>
		///		<para>Represents the value of the data member RegisterredApplication.ID.</para>
		/// </remarks>
		public Guid RegisterredApplicationID
		{
			get
			{
				return m_IDRegisterredApplication;
			}
			internal set
			{
				m_IDRegisterredApplication = value;
			}
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member RegisterredApplication.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredRolePermission"]/Property[@name="RegisterredApplication"]/value' />
		/// </value>
		/// <remarks>
		///		<para> Use RegisterredApplicationID to get or set the id (guid) of the RegisterredApplication and RegisterredApplication to get or set the RegisterredApplication itself.</para>
		/// </remarks>
		public RegisterredApplication RegisterredApplication
		{
			get
			{
				// The application is resolved from the cache or else from a detached collection
				// filtered by its ID. An empty ID throws.
				if (m_IDRegisterredApplication != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDRegisterredApplication);
					if (obj is RegisterredApplication) return obj as RegisterredApplication;

					RegisterredApplications registapplic = this.Root().Factory.CreateRegisterredApplications(null, this.IsReadOnly);
					registapplic.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRegisterredApplication.ToString().ToUpper() + "'");
					return registapplic[m_IDRegisterredApplication];
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), Identification(), "RegisterredApplication");
				}
			}
			set
			{
				// The rules are the same as for the other reference setters.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDRegisterredApplication = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("RegisterredApplication");
					}
					SetChanged();
				}
			} 
		}

		#endregion
	}

	/// <summary>
	/// <para><include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredApplication"]/summary/node()' /></para>
	/// </summary>
	public class RegisterredApplication : DataObjectBase
	{
		/// <exclude/>
		internal const string CLASSNAME = "RegisterredApplication";

		/// <exclude/>
		internal const string OBJECT_TYPE = "RegisterredApplication";

		/// <exclude/>
		internal const bool OBJECTGROUP_SSO = false;

		/// <exclude/>
		internal const string MEMBER_ID = "ID";

		/// <exclude/>
		internal const string MEMBER_NAME = "Name";

		/// <exclude/>
		internal const string MEMBER_DESCRIPTION = "Description";

		/// <exclude/>
		internal const string MEMBER_KEY = "Key";

		/// <exclude/>
		private Guid m_ID;

		/// <exclude/>
		private string m_Description;

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_Name
		{
			get
			{
				return MEMBER_NAME;
			}
		}

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_Description
		{
			get
			{
				return MEMBER_DESCRIPTION;
			}
		}

		/// <summary>
		/// String with the name of the data member
		/// </summary>
		public static string Property_Key
		{
			get
			{
				return MEMBER_KEY;
			}
		}
		#region DataMembers

		/// <exclude/>
		internal override StringCollection DataMembers()
		{
			StringCollection members = new StringCollection();
			members.Add(MEMBER_ID);
			members.Add(MEMBER_NAME);
			members.Add(MEMBER_DESCRIPTION);
			members.Add(MEMBER_KEY);
			return members;
		}

		#endregion

		/// <exclude/>
		private string	m_Name = string.Empty;

		/// <exclude/>
		private string	m_Key = string.Empty;

		/// <exclude/>
		protected internal RegisterredApplication( DataCollectionBase Parent, bool ReadOnly)
			:base(Parent, ReadOnly)
		{
		}

		/// <exclude/>
		public override Guid Identification()
		{
			return m_ID;
		}

		/// <exclude/>
		internal override void Identification( Guid ID)
		{
			m_ID = ID;
		}

		/// <exclude/>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		/// <exclude/>
		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <exclude/>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// <para>Override this method if you have a member(s) that uniquely identify the object (authentication).</para>
		/// </summary>
		/// <returns>return value</returns>
		public override string IdentificationName()
		{
			// The name serves as the identifying name. It is read after OnAccess so that the value
			// is current.
			OnAccess();
			return m_Name;
		}

		/// <summary>
		/// <para>Returns the object type.</para>
		/// </summary>
		/// <returns>The object type</returns>
		public override string ObjectType()
		{
			return "RegisterredApplication";
		}

		/// <summary>
		/// <para>Returns the object name object.</para>
		/// </summary>
		/// <returns>The object name</returns>
		public static string ObjectName()
		{
			return "RegisterredApplication";
		}

		/// <exclude/>
		protected override void RefreshCollections()
		{
			if (ID == Guid.Empty) return;
		}

		/// <exclude/>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <exclude/>
		protected internal override void Clear()
		{
			base.Clear();

			// Description resets to null, while Name and Key reset to empty. This mirrors the
			// field defaults.
			m_Name = string.Empty;
			m_Description = null;
			m_Key = string.Empty;
		}

		/// <exclude/>
		internal override bool SupportLazyLoading() 
		{
			return false;
		} 

		/// <exclude/>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			// Name and Key are cast directly. A DBNull in either column throws an
			// InvalidCastException, so those columns must always hold a value.
			m_Name = (string) dr[MEMBER_NAME];
			// A database NULL description becomes null, not an empty string.
			if (! (dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string) dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			m_Key = (string) dr[MEMBER_KEY];
		}

		/// <exclude/>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			// A null description is written as null. Name and Key are written as they stand,
			// including empty strings.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_KEY)] = m_Key;
		}

		/// <exclude/>
		protected override void UpdateMemberFinished()
		{
		}

		/// <exclude/>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid && !(refresh)) return;
		}

		/// <exclude/>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <exclude/>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid) 
			{
				if (IsCheckedout || IsNew) 
				{
					if (! Update( throwException)) return false;
				}
			}
			return true;
		}

		#region Properties
		/// <summary>
		/// <para>Gets the value of the data member ID.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredApplication"]/Property[@name="ID"]/value' />
		/// </value>
		/// <remarks>
		///		<para>The ID is used to identity a RegisterredApplication object without holding a reference to the RegisterredApplication itself.</para>
		/// </remarks>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// <para>Gets the containing collection of type RegisterredApplications.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredApplication"]/Property[@name="Parent"]/value' />
		/// </value>
		/// <remarks>
		/// <para>Use Parent to get a reference to the collection in which the RegisterredApplication object is contained.</para>
		/// </remarks>
		public RegisterredApplications Parent
		{
			get
			{
				OnAccess();
				return (RegisterredApplications) m_Parent;
			}
		}

		/// <summary>
		/// <para>Gets the collection of RegisterredApplicationHistory. Use this collection to fetch historical versions from the underlying database repository. The class RegisterredApplicationHistory is a read-only DWDataObject.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredApplication"]/Property[@name="History"]/value' />
		/// </value>
		/// <remarks>
		/// </remarks>
		public RegisterredApplicationHistories History
		{
			get
			{
				// A new history collection is created on every access. Keep the reference when it
				// is reused.
				return this.Root().Factory.CreateRegisterredApplicationHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member Name.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredApplication"]/Property[@name="Name"]/value' />
		/// </value>
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					// No check is made on the name. Any value, including null or a duplicate, is
					// stored, because MakeNameUnique is false.
					m_Name = value;
					SetChanged();
				}
			} 
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member Description.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredApplication"]/Property[@name="Description"]/value' />
		/// </value>
		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			} 
		}

		/// <summary>
		/// <para>Gets or Sets the the value of the data member Key.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="RegisterredApplication"]/Property[@name="Key"]/value' />
		/// </value>
		public string Key
		{
			get
			{
				OnAccess();
				return m_Key;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					// The key is stored without any check. Null or duplicate keys are stored the
					// same way.
					m_Key = value;
					SetChanged();
				}
			} 
		}
		#endregion
	}

	/// <summary>
	/// <para><include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ProjectVariableRoleValueHistory"]/summary/node()' /></para>
	/// </summary>
	public class ProjectVariableRoleValueHistory : HistoryBase
	{
		/// <exclude/>
		private Guid m_ID;

		/// <exclude/>
		private Guid m_IDProjectVariable;

		/// <exclude/>
		private Guid m_IDRole;

		/// <exclude/>
		private string m_Content;

		/// <exclude/>
		internal ProjectVariableRoleValueHistory(DataObjectBase Parent)
			:base(Parent)
		{
		}

		/// <exclude/>
		internal override void RefreshMember(DataRow dr)
		{
			// ID and IDProjectVariable are required: they are converted directly, with no DBNull
			// branch.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectVariable = DWConvertion.ToGuid(dr["IDProjectVariable"]);
			// A NULL role becomes Guid.Empty. Callers should read Guid.Empty as "no role" rather
			// than as a real role ID.
			if (! (dr["IDRole"] is System.DBNull))
			{
				m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			}
			else
			{
				m_IDRole = Guid.Empty;
			}
			// A NULL content stays null, which is not the same as an empty string.
			if (! (dr["Content"] is System.DBNull))
			{
				m_Content = (string) dr["Content"];
			}
			else
			{
				m_Content = null;
			}
		}

		#region Properties

		/// <summary>
		/// <para>Gets the ID of the ProjectVariableRoleValueHistory object.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ProjectVariableRoleValueHistory"]/Property[@name="ID"]/value' />
		/// </value>
		public Guid ID
		{
			get
			{
				// The history row is loaded on the first read of any property. Later reads return
				// the values already held.
				if (!Loaded) GetMembers();
				return m_ID;
			}
		}

		/// <summary>
		/// <para>Gets the IDProjectVariable of the ProjectVariableRoleValueHistory object.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ProjectVariableRoleValueHistory"]/Property[@name="IDProjectVariable"]/value' />
		/// </value>
		public Guid IDProjectVariable
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_IDProjectVariable;
			}
		}

		/// <summary>
		/// <para>Gets the IDRole of the ProjectVariableRoleValueHistory object.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ProjectVariableRoleValueHistory"]/Property[@name="IDRole"]/value' />
		/// </value>
		public Guid IDRole
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_IDRole;
			}
		}

		/// <summary>
		/// <para>Gets the Content of the ProjectVariableRoleValueHistory object.</para>
		/// </summary>
		/// <value>
		/// <include file='Documentation/tlRoot.xml' path='TreeDocumentation/Class[@name="ProjectVariableRoleValueHistory"]/Property[@name="Content"]/value' />
		/// </value>
        public string Content
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Content;
			}
		}
		#endregion
	}
}
