/*
 * Maps one row of the ProjectOrModelUserSetting table to a tree object that links a visual
 * framework, an optional authorization object and a setting to a string value. The file also holds
 * the collection that keeps such objects under a visual framework. RefreshMember copies row cells
 * into the private fields, and UpdateMember writes them back into a value array by column
 * position, with matching DBNull handling in both directions. Linked objects are resolved from
 * their stored GUIDs, first through the root cache and otherwise by loading a collection filtered
 * on that ID. The collection builds members from rows, adds new ones bound to its parent's ID and
 * can list deleted members from its trashcan.
 */
using System;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using System.Collections.Specialized;
using System.Data;

namespace AlnoLix.Tree
{

	//##############################################################################################
	// VisualFrameworkUserSetting
	//##############################################################################################
	public class VisualFrameworkUserSetting : DataObjectBase
	{
		internal const string CLASSNAME = "VisualFrameworkUserSetting";
		/// <summary>
		/// Type name returned by ObjectType, by the static ObjectName and by the collection's
		/// ObjectType, so members and collection report the same type.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelUserSetting";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_VALUE = "Value";
		


		public static string Property_ID 
		{
			get { return VisualFrameworkUserSetting.MEMBER_ID; }
		}

		public static string Property_IDProjectOrModel 
		{
			get { return VisualFrameworkUserSetting.MEMBER_IDPROJECTORMODEL; }
		}

		public static string Property_IDAuthorizationObject 
		{
			get { return VisualFrameworkUserSetting.MEMBER_IDAUTHORIZATIONOBJECT; }
		}

		public static string Property_IDSetting 
		{
			get { return VisualFrameworkUserSetting.MEMBER_IDSETTING; }
		}

		public static string Property_Value 
		{
			get { return VisualFrameworkUserSetting.MEMBER_VALUE; }
		}

		/// <summary>
		/// Column names handled by this object; each must match a cell read in RefreshMember and a
		/// slot written in UpdateMember.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection() { MEMBER_ID, MEMBER_IDPROJECTORMODEL, MEMBER_IDAUTHORIZATIONOBJECT, MEMBER_IDSETTING, MEMBER_VALUE  };
		}
	
		private System.Guid	m_ID;
		private System.Guid	m_IDProjectOrModel;
		private System.Guid	m_IDAuthorizationObject;
		private System.Guid	m_IDSetting;
		private System.String	m_Value;
		
		protected internal VisualFrameworkUserSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		public override System.Guid Identification()
		{
				return m_ID;
		}

		internal override void Identification(System.Guid ID)
		{
				m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return VisualFrameworkUserSetting.MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return VisualFrameworkUserSetting.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		public override string IdentificationName()
		{
			return "";
		}

		public override string ObjectType()
		{
			return VisualFrameworkUserSetting.OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return VisualFrameworkUserSetting.OBJECT_TYPE;
		}
		protected override void RefreshCollections()
		{
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// m_ID is left untouched, so a cleared object keeps its identity while the linked IDs and
		/// the value return to empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectOrModel = System.Guid.Empty;
			m_IDAuthorizationObject = System.Guid.Empty;
			m_IDSetting = System.Guid.Empty;
			m_Value = null;

		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Only the authorization link and Value accept DBNull, which becomes Guid.Empty or null;
		/// ID, IDProjectOrModel and IDSetting are always converted from the cell text.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			if(!(dr[MEMBER_IDAUTHORIZATIONOBJECT] is System.DBNull))
				m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			else
				m_IDAuthorizationObject = System.Guid.Empty;
				
			m_IDSetting = DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString());
			if(!(dr[MEMBER_VALUE] is System.DBNull))
				m_Value = (System.String)dr[MEMBER_VALUE];
			else
				m_Value = null;
		}

		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Slots are found by column name, so the table's column order does not matter.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			// Guid.Empty is written as DBNull, so a row read by RefreshMember and written back
			// keeps a missing authorization object missing.
			if(m_IDAuthorizationObject == System.Guid.Empty)
				arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = System.DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		}

		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr,bool refresh)
		{
			if(!this.IsValid)
			{
			}
		}
			
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
			
		/// <summary>
		/// Saves only a valid object that is new or checked out, and any other state counts as
		/// success; false comes only from a failed Update.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
				if (IsCheckedout || IsNew)
					if (!Update(throwException))
						return false;
			return true;
		}

		//Setters/Getters
		public System.Guid ID
		{
			get { return m_ID; }
		}

		public VisualFrameworkUserSettings Parent
		{
			get 
			{
				this.OnAccess();
				return (VisualFrameworkUserSettings)m_Parent;
			}
		}

		/// <summary>
		/// Each read builds a new histories collection for this object through the factory.
		/// </summary>
		public VisualFrameworkUserSettingHistories History
		{
			get 
			{
				VisualFrameworkUserSettingHistories histories;
				histories = this.Root().Factory.CreateVisualFrameworkUserSettingHistories(this.Root(), this);
				return histories;
			}
		}
	
		public System.Guid IDProjectOrModel
		{
			get 
			{
				OnAccess();
				return m_IDProjectOrModel;
			}
			// OnAccess runs first only when the root allows setters to refresh members, and the
			// field changes and is marked changed only when CanChange(true) allows it.
			set 
			{
				if(this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_IDProjectOrModel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Unlike the other link getters, this one does not call OnAccess. An empty ID gives null,
		/// and a cache hit of another type falls through to loading. The fallback creates a
		/// parentless collection filtered by WC_PREFIX plus ID='&lt;upper-case GUID&gt;', then
		/// indexes it by the same GUID.
		/// </summary>
		public VisualFramework ProjectOrModel
		{
			get 
			{
				if(m_IDProjectOrModel != System.Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDProjectOrModel);
					if(obj is VisualFramework)
						return (VisualFramework)obj;
					else
					{
						VisualFrameworks visualFrameworks = this.Root().Factory.CreateVisualFrameworks(null, this.IsReadOnly);
						visualFrameworks.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
						return visualFrameworks[m_IDProjectOrModel];
					}
				}
				else
					return null;
			}
		}
	
		public System.Guid AuthorizationObjectID
		{
			get 
			{
				return m_IDAuthorizationObject;
			}
			// The internal setter writes the field directly, with no CanChange check and no
			// SetChanged.
			internal set 
			{
				m_IDAuthorizationObject = value;
			}
		}

		public AuthorizationObject AuthorizationObject
		{
			get 
			{
				OnAccess();
				if(m_IDAuthorizationObject != System.Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDAuthorizationObject);
					if(obj is AuthorizationObject)
						return (AuthorizationObject)obj;
					else
					{
						AuthorizationObjects collection = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
						collection.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return collection[m_IDAuthorizationObject];
					}
				}
				else
					return null;
			}
			set 
			{
				if(this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					// A null object, or one from a different root, clears the link to Guid.Empty
					// instead of throwing.
					if(value != null)
						if(this.Root() == value.Root())
							m_IDAuthorizationObject = value.Identification();
						else
							m_IDAuthorizationObject = System.Guid.Empty;
					else
						m_IDAuthorizationObject = System.Guid.Empty;
					SetChanged();
				}
			}
		}

		public System.Guid SettingID
		{
			get 
			{
				return m_IDSetting;
			}
			internal set 
			{
				m_IDSetting = value;
			}
		}

		/// <summary>
		/// The setting link is required: an empty ID throws EmptyMemberPropertyException, where the
		/// other link getters return null.
		/// </summary>
		public Setting Setting
		{
			get 
			{
				OnAccess();
				if(m_IDSetting != System.Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDSetting);
					if(obj is Setting)
						return (Setting)obj;
					else
					{
						Settings collection = this.Root().Factory.CreateSettings(null, this.IsReadOnly);
						collection.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDSetting.ToString().ToUpper() + "'");
						return collection[m_IDSetting];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(),Identification(),"Setting");
				}
			}
			set 
			{
				if(this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					// Null values and objects from another root throw, so this setter can never
					// clear the stored link.
					if(value != null)
						if(this.Root() == value.Root())
							m_IDSetting = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID,value.Root().CosID);
					else
						throw new DWCoreEmptyArgumentException("Setting");
					SetChanged();
				}
			}
		}

		public System.String Value
		{
			get 
			{
				OnAccess();
				return m_Value;
			}
			set 
			{
				if(this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_Value = value;
					SetChanged();
				}
			}
		}

	}

	/********************************************************************
	 * VisualFrameworkUserSettings
	 ********************************************************************/
	public class VisualFrameworkUserSettings : DataCollectionBase
	{
		protected internal VisualFrameworkUserSettings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// Checks the timestamp and access before the lookup; a missing key gives null unless the
		/// root makes indexers throw.
		/// </summary>
		public VisualFrameworkUserSetting this[System.Guid key]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				object member = m_diction[key];
				if(member == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (VisualFrameworkUserSetting)member;
			}
		}
	
			
		/// <summary>
		/// Without an order list this walks the enumerator to position Index. With one, each
		/// position maps to a member ID, and when Index is past the end, IDs of members not yet
		/// listed are appended first. Example: the list holds 2 IDs and the dictionary 3 members,
		/// so Index 2 appends the third member at position 2 and returns it. A position that is
		/// still out of range gives null.
		/// </summary>
		public VisualFrameworkUserSetting this[int Index]
		{
			get
			{
				int i = -1;
				VisualFrameworkUserSetting current = null;
				if(m_orderlist == null)
				{
					VisualFrameworkUserSettingsEnumerator enumerator = this.GetEnumerator();
					while(enumerator.MoveNext())
					{
						i++;
						current = enumerator.Current;
						if(i == Index)
						{
							return current;
						}
					}
				}
				else
				{
					if(Index >= m_orderlist.Count)
					{
						foreach(System.Collections.DictionaryEntry entry in m_diction)
						{
							DataObjectBase temp;
							System.Guid memberId;
							temp = (DataObjectBase)entry.Value;
							memberId = temp.Identification();
							if(!m_orderlist.ContainsValue(memberId))
								m_orderlist.Add(m_orderlist.Count,temp.Identification());
						}
					}
					if(Index < m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		}

		public VisualFrameworkUserSettingsEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			return new VisualFrameworkUserSettingsEnumerator(base.GetEnumerator());
		}
	
		/// <summary>
		/// Builds a read-only trash collection that shares this collection's root and where clause,
		/// then fills it from m_trashcan. If that yields nothing, it calls Refresh(true) on the
		/// trash collection and copies the results into m_trashcan for later calls, and failures
		/// are only logged. An empty result is returned as null, not as an empty collection.
		/// </summary>
		public VisualFrameworkUserSettings RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			VisualFrameworkUserSettings tempcol = new VisualFrameworkUserSettings(null, true);
			tempcol.m_isTrash = true;
			tempcol.Root(this.Root());
			tempcol.m_WhereClause = this.m_WhereClause;
			foreach(object obj in this.m_trashcan)
			{
				VisualFrameworkUserSetting temp = (VisualFrameworkUserSetting)((System.Collections.DictionaryEntry)obj).Value;
				if(temp != null)
					tempcol.m_diction.Add(temp.Identification(),temp);
			}
			if(tempcol.Count == 0)
			{
				try
				{
					tempcol.Refresh(true);
					foreach(DataObjectBase obj in tempcol)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch(System.Exception exc)
				{
					LOG.WriteError(exc);
				}
			}
			if(tempcol.Count == 0)
				return null;
			else
				return tempcol;
		}

		public override string ObjectType()
		{
			return VisualFrameworkUserSetting.OBJECT_TYPE;
		}

		internal override string IdentificationColumn()
		{
			return VisualFrameworkUserSetting.MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return VisualFrameworkUserSetting.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		internal override bool CheckoutEnabled()
		{ 
			return true;
		}
		
		internal VisualFramework Parent
		{
			get 
			{
				return (VisualFramework)m_Parent;
			}
		}
		
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID comes from the row's identification column; new Guid throws when that text is
			// not a GUID.
			System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
			VisualFrameworkUserSetting temp = this.Root().Factory.CreateVisualFrameworkUserSetting(id,this,IsReadOnly);
			if(temp != null)
			{
				// The factory may hand back an object that already exists. It is refreshed from
				// the row only when it is neither valid nor checked out, so checked-out edits are
				// not overwritten.
				if(!temp.IsValid && !temp.IsCheckedout)
					temp.Refresh(dr);
			}
			
			// A row without a usable StampStatus still yields a member: the exception is
			// swallowed, and the status setup and PostInitialize calls after the failing step are
			// skipped.
			try
			{
				EObjectStatus objstatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				temp.InitStatus(objstatus,false);
				temp.PostInitialize();
			}
			catch(Exception)
			{
			}

			return temp;
		}

		/// <summary>
		/// Uses a freshly generated GUID as the new member's ID.
		/// </summary>
		public VisualFrameworkUserSetting Add()
		{
			return this.Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException. The object is marked New
		/// before IDProjectOrModel is set, so the setter's CanChange check runs on a new object
		/// that is then bound to the parent's ID.
		/// </summary>
		public VisualFrameworkUserSetting Add(System.Guid id)
		{
			this.OnAccess();
			VisualFrameworkUserSetting temp = null;
			if(!this.IsReadOnly)
			{
				temp = this.Root().Factory.CreateVisualFrameworkUserSetting(id,this,IsReadOnly);
				if(temp != null)
				{
					temp.InitStatus(EObjectStatus.New,true);
					temp.IDProjectOrModel = this.m_Parent.Identification();
					temp.PostInitialize();
					AddMemberToCollection(temp);					
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());
			return temp;
		}
	
		public class VisualFrameworkUserSettingsEnumerator
		{
			public VisualFrameworkUserSettingsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public VisualFrameworkUserSetting Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// Current casts the value of the base DictionaryEntry, so the base enumeration
					// must hold VisualFrameworkUserSetting values.
					return (VisualFrameworkUserSetting)((System.Collections.DictionaryEntry)obj).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}

			private System.Collections.IEnumerator baseEnumerator;
		}
	}
}
