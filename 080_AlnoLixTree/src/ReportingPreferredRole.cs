using System;
using System.Data;
using System.Collections;
using System.Collections.Specialized;

using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Object;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	//***************  ReportingPreferredRole ******************
	
	/// <summary>
	/// Class ReportingPreferredRole.
	/// </summary>
	public class ReportingPreferredRole : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingPreferredRole";
		internal const string OBJECT_TYPE = "PreferredModelRoleAuthorizationObject";
		internal const bool OBJECTGROUP_SSO = false;
		
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string MEMBER_IDROLE = "IDRole";
		
		
		/*---------------------------- ATTRIBUTE MEMBERS-------------------*/
		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDRole;
		
		/*---------------------------- ALL MEMBER NAMES-------------------*/
		/// <summary>
		/// The property ID is corresponding to the attribute member ID.
		/// </summary>
		public static string Property_ID { get{return MEMBER_ID;} }
		/// <summary>
		/// The property IDProjectOrModel is corresponding to the attribute member IDProjectOrModel.
		/// </summary>
		public static string Property_IDProjectOrModel { get{return MEMBER_IDPROJECTORMODEL;} }
		/// <summary>
		/// The property IDAuthorizationObject is corresponding to the attribute member IDAuthorizationObject.
		/// </summary>
		public static string Property_IDAuthorizationObject { get{return MEMBER_IDAUTHORIZATIONOBJECT;} }
		/// <summary>
		/// The property IDRole is corresponding to the attribute member IDRole.
		/// </summary>
		public static string Property_IDRole { get{return MEMBER_IDROLE;} }

		/// <summary>Returns the data member names of this object.</summary>	
		internal override StringCollection DataMembers()
		{
			// These names must match the column names used by RefreshMember and UpdateMember.
			return new StringCollection
				{
					MEMBER_ID, 
					MEMBER_IDPROJECTORMODEL, 
					MEMBER_IDAUTHORIZATIONOBJECT, 
					MEMBER_IDROLE
				};
		}
		/*-----------------------CONSTRUCTORS--------------------------------*/
		/// <summary>
		/// The constructor.
		/// </summary>
		protected internal ReportingPreferredRole(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)			
		{	
		}
		
		/*---------------------------- TREE BASE MEMBERS-------------------*/
		/// <summary>
		/// Returns the Guid of the identification of this object.
		/// </summary>
		public override Guid Identification()
		{
			return this.m_ID;
		}
		internal override void Identification(Guid ID)
		{
			this.m_ID = ID;
		}
		/// <summary>
		/// Returns the name of the identification column.
		/// </summary>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{	
			// Reports that the object can belong to more than one kind of parent.
			return true;
		}

		/// <summary>
		/// Returns the name of the object, if it has one.
		/// </summary>
		public override string IdentificationName()
		{
			return string.Empty;
		}
		/// <summary>
		/// Returns the type of this object.
		/// </summary>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		/// <summary>
		/// Returns the type of this object.
		/// </summary>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
		/// <summary>
		/// Refreshes the collections within this object.
		/// </summary>
		protected override void RefreshCollections()
		{			
		}
		/// <summary>
		/// Sets the names of this object unique.
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/*---------------------STORED PROPERTIES AND METHODS-----------------------*/
		
		/// <summary>Sets the reference members to empty in this object.</summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectOrModel = Guid.Empty;
			m_IDAuthorizationObject = Guid.Empty;
			m_IDRole = Guid.Empty;
		}

		internal override bool SupportLazyLoading()
		{
			// Lazy loading is off, so RefreshMember fills every field at once and LoadLazy has
			// nothing to fetch.
			return false;
		}

		internal override void RefreshMember(DataRow dr) 
		{			
			// Every column goes through ToString before conversion to Guid. The row must therefore
			// hold a value DWConvertion.ToGuid accepts for all four columns.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
		}		
		
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{			
			// Columns are found by name, so the table's column order does not matter. A missing
			// column gives IndexOf -1 and the array write throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;			
		}

		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{	
			if (IsValid)
			{
			}			
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{			
				// Only new or checked-out objects are written. Any other valid or invalid object
				// reports success without calling Update.
				if (IsCheckedout || IsNew)
				{
					// A failed Update returns false only when throwException lets Update return
					// instead of throwing.
					if (!Update(throwException))
						return false;

				}
			}

			return true;
		}


		/*---------------------PUBLIC PROPERTIES-----------------------*/
		/// <summary>
		/// Gets the ID property.
		/// </summary>
		public Guid ID
		{
			get {				
				return this.m_ID;
			}
		}

		/// <summary>
		/// Gets the ReportingPreferredRoles parent object of this object.
		/// </summary>
		public ReportingPreferredRoles Parent
		{			
			get { 
				// OnAccess runs before the parent is returned. The cast requires the parent
				// collection to be a ReportingPreferredRoles.
				OnAccess();
				return (ReportingPreferredRoles) m_Parent;
			}
		}

		/// <summary>
		/// Gets the history of this object.
		/// </summary>
		public ReportingPreferredRoleHistories History
		{
			get
			{
				// A history collection is requested from the factory on every read. Nothing is
				// stored on this object.
				return this.Root().Factory.CreateReportingPreferredRoleHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// Gets the IDProjectOrModel property.
		/// </summary>
		public Guid ReportingID
		{
			get {				
				return this.m_IDProjectOrModel;
			}
			// The internal setter assigns the ID directly, bypassing CanChange, the Root check and
			// SetChanged, so the object is not marked changed.
			internal set
			{
				this.m_IDProjectOrModel = value;
			}
		}
		
		public Reporting Reporting
		{
			// The cache is checked first. On a miss, a collection filtered on this ID is loaded
			// and indexed by the same key. An empty ID throws EmptyMemberPropertyException instead
			// of returning null.
			get
			{   if (this.m_IDProjectOrModel!= Guid.Empty)
				{
					ITreeBase ret = this.Root().Cache.GetObject(this.m_IDProjectOrModel);
				    if (ret is Reporting)
						return (Reporting) ret;
				   else
				   {
					   Reportings Reportings = this.Root().Factory.CreateReportings(null, this.IsReadOnly);
					   // The ID is written in upper case inside the where clause, in the same text
					   // form used for other ID lookups in these files.
					   Reportings.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDProjectOrModel.ToString().ToUpper() +"'");
						return Reportings[this.m_IDProjectOrModel];
				   }				
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Reporting");
				}
			}
			set
			{
				// The optional refresh runs before CanChange, so the check sees current data.
				// CanChange(true) gates the assignment; when it returns false, nothing changes. A
				// null value throws DWCoreEmptyArgumentException. A value from another Root throws
				// InconsistentMemberPropertyException. SetChanged runs only after a successful
				// assignment.
				if (this.Root().AllowSetterToRefreshMember) {OnAccess();};
				if (CanChange(true))
				{
					if (value != null)
					{	
						if (this.Root() == value.Root())		
							this.m_IDProjectOrModel = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Reporting");
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Gets the IDAuthorizationObject property.
		/// </summary>
		public Guid AuthorizationObjectID
		{
			get {				
				return this.m_IDAuthorizationObject;
			}
			// The internal setter skips change tracking in the same way as ReportingID.
			internal set
			{
				this.m_IDAuthorizationObject = value;
			}
		}
		
		public AuthorizationObject AuthorizationObject
		{
			get
			{   if (this.m_IDAuthorizationObject!= Guid.Empty)
				{
					ITreeBase ret = this.Root().Cache.GetObject(this.m_IDAuthorizationObject);
				    if (ret is AuthorizationObject)
						return (AuthorizationObject) ret;
				   else
				   {
					   AuthorizationObjects AuthorizationObjects = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
					   AuthorizationObjects.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDAuthorizationObject.ToString().ToUpper() +"'");
						return AuthorizationObjects[this.m_IDAuthorizationObject];
				   }				
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AuthorizationObject");
				}
			}
			set
			{
				// The same rules as the Reporting setter apply: refresh, CanChange, a non-null
				// value from the same Root, then SetChanged.
				if (this.Root().AllowSetterToRefreshMember) {OnAccess();};
				if (CanChange(true))
				{
					if (value != null)
					{	
						if (this.Root() == value.Root())		
							this.m_IDAuthorizationObject = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
					{
						throw new DWCoreEmptyArgumentException("AuthorizationObject");
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Gets the IDRole property.
		/// </summary>
		public Guid ReportingRoleID
		{
			get {				
				return this.m_IDRole;
			}
			// The internal setter skips change tracking in the same way as ReportingID.
			internal set
			{
				this.m_IDRole = value;
			}
		}
		
		public ReportingRole ReportingRole
		{
			get
			{   if (this.m_IDRole!= Guid.Empty)
				{
					ITreeBase ret = this.Root().Cache.GetObject(this.m_IDRole);
				    if (ret is ReportingRole)
						return (ReportingRole) ret;
				   else
				   {
					   ReportingRoles ReportingRoles = this.Root().Factory.CreateReportingRoles(null, this.IsReadOnly);
					   ReportingRoles.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDRole.ToString().ToUpper() +"'");
						return ReportingRoles[this.m_IDRole];
				   }				
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ReportingRole");
				}
			}
			set
			{
				// The same rules as the Reporting setter apply: refresh, CanChange, a non-null
				// value from the same Root, then SetChanged.
				if (this.Root().AllowSetterToRefreshMember) {OnAccess();};
				if (CanChange(true))
				{
					if (value != null)
					{	
						if (this.Root() == value.Root())		
							this.m_IDRole = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ReportingRole");
					}
					SetChanged();
				}
			}
		}
	}
	
	//***************  ReportingPOVSettings ******************
	
	/// <summary>
	/// This class is a data collection for ReportingPOVSetting data objects.
	/// You can use this class to manage a collection of objects.
	/// </summary>
	public class ReportingPOVSettings : DataCollectionBase
	{
		/*-----------------------CONSTRUCTORS--------------------------------*/
		protected internal ReportingPOVSettings(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		/*---------------------INDEXERS-----------------------*/

		/// <summary>
		/// Gets a member by a key.
		/// </summary>
		/// <param name="key">Key of the object.</param>
		/// <returns>A ReportingPOVSetting reference.</returns>
		public ReportingPOVSetting this[Guid key]
		{
			get
			{
				// The timestamp check and OnAccess run before the dictionary is read. A missing
				// key gives null, or throws when IndexerThrowsException is set.
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				if (obj == null && this.Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ReportingPOVSetting) obj;
			}
		}
		
		/// <summary>
		/// Gets a member by an index.
		/// This method uses some ordering to get the object at the specified index position.
		/// </summary>
		/// <param name="Index">Index of the member (starts with 0).</param>
		/// <returns>A ReportingPOVSetting reference or null, if no member was found by the specified index.</returns>
		public ReportingPOVSetting this[int Index]
		{
			get
			{
				int i=-1;
				ReportingPOVSetting ret=null;
				// Without an order list, the position follows dictionary enumeration order.
				if (m_orderlist == null)
				{
					ReportingPOVSettingsEnumerator enumerator=GetEnumerator();
					while(enumerator.MoveNext())	
					{
						i++;
						ret=enumerator.Current;
						if (i==Index) 
							return ret;
					}					
				}
				else
				{
					// With an order list, members not yet listed are appended in dictionary order,
					// so positions already assigned stay fixed. For example, with 3 listed
					// members, 5 loaded members and Index 4, the two unlisted members become
					// positions 3 and 4.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase dataObject = (DataObjectBase) entry.Value;
							Guid id = dataObject.Identification();
							if(!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, dataObject.Identification());
							}				
						}
					}
					if(Index < m_orderlist.Count) 
					{
						Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}
		
		/// <summary>
		/// Returns a list enumerator.
		/// </summary>
		public ReportingPOVSettingsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingPOVSettingsEnumerator(base.GetEnumerator());
		 }
		/// <summary>
		/// This method gets the corresponding ReportingPOVSettings trashcan collection and all sub trash collections from the trashcan of this current object.
		/// </summary>
		public ReportingPOVSettings RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash collection is read-only, has no parent and reuses this where clause. It is
			// filled from the local trashcan first.
			ReportingPOVSettings newCollection = new ReportingPOVSettings(null, true);
			newCollection.m_isTrash = true;
			newCollection.Root(this.Root());
			newCollection.m_WhereClause = m_WhereClause;
			foreach (DictionaryEntry entry in m_trashcan)
			{
				ReportingPOVSetting obj = (ReportingPOVSetting) entry.Value;
				if (obj != null)
					newCollection.m_diction.Add(obj.Identification(), obj);
			}
			// Only when the local trashcan is empty is the trash reloaded from the database. The
			// results are copied back into m_trashcan so the next call finds them locally.
			if (newCollection.Count==0)
			{
				try 
				{
					newCollection.Refresh(true);
					foreach (DataObjectBase dataObject in newCollection)
					{
						m_trashcan[dataObject.Identification()] = dataObject;
					}
				}
				catch(Exception err)
				{
					// A load error is logged, not thrown. The caller then gets null, the same as
					// when there is no trash.
					Log.LOG.WriteError(err);
				}
			}
			
			// An empty trash returns null rather than an empty collection.
			if (newCollection.Count==0)
				return null;
			else
				return newCollection;
		}
		/// <summary>
		/// Gets a member by a name.
		/// </summary>
		/// <param name="memberName">Name of a member.</param>
		/// <returns>A ReportingPOVSetting reference.</returns>
		public ReportingPOVSetting this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ReportingPOVSetting obj = Name(memberName);
                if (obj == null && this.Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}
				return obj; 
			}
		}

		/// <summary>
		/// This method checks if a specified ReportingPOVSetting name already exists within this object.
		/// </summary>
		/// <param name="name">Name of the member to compare with.</param>
		/// <returns>True, if an equal member has been found, otherwise false.</returns>
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}
		/// <summary>
		/// Gets an object from the collection by the specified name.
		/// </summary>
		/// <param name="membername">Name of a member.</param>
		/// <returns>A ReportingPOVSetting reference.</returns>
		private ReportingPOVSetting Name(string membername)
		{
			// A null name never matches, so ContainsName(null) is false.
			if (membername == null) return null;
			ReportingPOVSetting ret = null;			
			ReportingPOVSettingsEnumerator enumerator=GetEnumerator();
			while(enumerator.MoveNext())	
			{
				ret=enumerator.Current;
				// The name match ignores case by comparing ToUpper of both names, using the
				// current culture. Members with a null name never match.
				if (ret != null && ret.Name != null && ret.Name.ToUpper().Equals(membername.ToUpper()))	
				{
					return ret;
				}
			}
			return null;			
		}
		/*-------------------------- METHODS---------------------------------*/
		/// <summary>
		/// This method returns the name of the objecttype of this collection. The name is the root name of all object classnames.
		/// </summary>
		public override string ObjectType()
		{
			return "ReportingPOVSetting";
		}

		/// <summary>
		/// This method returns the unique key column name of this collection. (Overrides DataCollectionBase.IdentificationColumn)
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
		/// This method gets the parent object of this collection.
		/// </summary>
		internal ReportingPOV Parent
		{			
			get { 
				return (ReportingPOV)m_Parent;
			}
		}
		
		/// <summary>
		/// This method creates a member instance.
		/// </summary>
		/// <param name="dr">DataRow with data. Can be null, then all properties are default.</param>
		/// <returns>A reference of the DataObject</returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The key is parsed from the ID column. A value that is not a Guid throws
			// FormatException before any object is created.
			Guid key = new Guid(dr[IdentificationColumn()].ToString());
			ReportingPOVSetting obj = Root().Factory.CreateReportingPOVSetting(key, this, this.IsReadOnly);
			// Row data is applied only to an object that is neither valid nor checked out, so
			// local edits on a checked-out object are not overwritten.
			if (obj != null && !obj.IsValid && !obj.IsCheckedout)
				obj.Refresh(dr);

			try
			{			
				// If StampStatus is missing or cannot be converted, the exception is swallowed.
				// InitStatus and PostInitialize are then skipped, and the object is returned as
				// the factory left it.
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch(System.Exception)
			{}
			return obj;	
		}	
			
			
		/// <summary>
		/// This method creates a new instance of a ReportingPOVSetting data object with a new key.
		/// </summary>
		/// <returns>Reference of the object.</returns>
		public ReportingPOVSetting Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// This method creates a new instance of a ReportingPOVSetting data object with the specified key.
		/// </summary>
		/// <param name ="id">Instance of a Guid that is the unique key for the member.</param>
		/// <returns>Reference of the object.</returns>
		public ReportingPOVSetting Add(Guid id)
		{
			OnAccess();
			ReportingPOVSetting ret = null;
			// A read-only collection throws CollectionIsReadOnlyException. When the factory
			// returns null, nothing is added and null is returned.
			if (!IsReadOnly)
			{				
				ReportingPOVSetting obj = Root().Factory.CreateReportingPOVSetting(id , this, this.IsReadOnly);
				if (obj != null)
				{
					// The new member is marked changed and linked to the parent ID before
					// PostInitialize runs and before it joins the collection.
					obj.InitStatus(EObjectStatus.New, true);
					obj.IDReportingPOV = this.m_Parent.Identification();
					obj.PostInitialize();
					AddMemberToCollection(obj);
					ret = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return ret;
		}

		/*--START ITERATOR--*/
		/// <summary>
		/// This class wraps around the base dictionary enumerator and extends
		/// it by accessing items that are enumerators themselves.
		/// </summary>
		public class ReportingPOVSettingsEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// This class wraps around the base dictionary enumerator and extends
			/// it by accessing items that are enumerators themselves.
			/// </summary>
			/// <param name="baseEnum">Enumerator instance.</param>
			public ReportingPOVSettingsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator=baseEnum;
			}

			/// <summary>Instantiate and move to the next object in collection.</summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>Gets access to the current object in the list.</summary>
			public ReportingPOVSetting Current
			{
				get
				{
					object objectEntry = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items. The value is the member
					// and the key is its ID.
					return (ReportingPOVSetting) ((DictionaryEntry) objectEntry).Value; 
				}
			}

			/// <summary>Reinitializes the dictionary enumerator.</summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		/*--END ITERATOR--*/
	}
	//***************  ProjectSharedStringValues ******************
	
	/// <summary>
	/// This class is a data collection for ProjectSharedStringValue data objects.
	/// You can use this class to manage a collection of objects.
	/// </summary>
	public class ProjectSharedStringValues : DataCollectionBase
	{
		/*-----------------------CONSTRUCTORS--------------------------------*/
		protected internal ProjectSharedStringValues(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		/*---------------------INDEXERS-----------------------*/

		/// <summary>
		/// Gets a member by a key.
		/// </summary>
		/// <param name="key">Key of the object.</param>
		/// <returns>A ProjectSharedStringValue reference.</returns>
		public ProjectSharedStringValue this[Guid key]
		{
			get
			{
				// The lookup rules match ReportingPOVSettings: a null result unless
				// IndexerThrowsException is set.
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				if (obj == null && this.Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ProjectSharedStringValue) obj;
			}
		}
		
		/// <summary>
		/// Gets a member by an index.
		/// This method uses some ordering to get the object at the specified index position.
		/// </summary>
		/// <param name="Index">Index of the member (starts with 0).</param>
		/// <returns>A ProjectSharedStringValue reference or null, if no member was found by the specified index.</returns>
		public ProjectSharedStringValue this[int Index]
		{
			get
			{
				int i=-1;
				ProjectSharedStringValue ret=null;
				// The positional rules match ReportingPOVSettings: unlisted members are appended
				// to the order list in dictionary order.
				if (m_orderlist == null)
				{
					ProjectSharedStringValuesEnumerator enumerator=GetEnumerator();
					while(enumerator.MoveNext())	
					{
						i++;
						ret=enumerator.Current;
						if (i==Index) 
							return ret;
					}					
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase dataObject = (DataObjectBase) entry.Value;
							Guid id = dataObject.Identification();
							if(!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, dataObject.Identification());
							}				
						}
					}
					if(Index < m_orderlist.Count) 
					{
						Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}
		
		/// <summary>
		/// Returns a list enumerator.
		/// </summary>
		public ProjectSharedStringValuesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectSharedStringValuesEnumerator(base.GetEnumerator());
		 }
		/// <summary>
		/// This method gets the corresponding ProjectSharedStringValues trashcan collection and all sub trash collections from the trashcan of this current object.
		/// </summary>
		public ProjectSharedStringValues RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ProjectSharedStringValues newCollection = new ProjectSharedStringValues(null, true);
			newCollection.m_isTrash = true;
			newCollection.Root(this.Root());
			newCollection.m_WhereClause = m_WhereClause;
			foreach (DictionaryEntry entry in m_trashcan)
			{
				ProjectSharedStringValue obj = (ProjectSharedStringValue) entry.Value;
				if (obj != null)
					newCollection.m_diction.Add(obj.Identification(), obj);
			}
			// The local trashcan is used first. Otherwise the trash is loaded from the database
			// and cached. Errors are logged, and an empty result returns null.
			if (newCollection.Count==0)
			{
				try 
				{
					newCollection.Refresh(true);
					foreach (DataObjectBase dataObject in newCollection)
					{
						m_trashcan[dataObject.Identification()] = dataObject;
					}
				}
				catch(Exception err)
				{
					Log.LOG.WriteError(err);
				}
			}
			
			if (newCollection.Count==0)
				return null;
			else
				return newCollection;
		}
		/*-------------------------- METHODS---------------------------------*/
		/// <summary>
		/// This method returns the name of the objecttype of this collection. The name is the root name of all object classnames.
		/// </summary>
		public override string ObjectType()
		{
			return "ProjectSharedStringValue";
		}

		/// <summary>
		/// This method returns the unique key column name of this collection. (Overrides DataCollectionBase.IdentificationColumn)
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
		/// This method gets the parent object of this collection.
		/// </summary>
		internal ProjectSharedString Parent
		{			
			get { 
				return (ProjectSharedString)m_Parent;
			}
		}
		
		/// <summary>
		/// This method creates a member instance.
		/// </summary>
		/// <param name="dr">DataRow with data. Can be null, then all properties are default.</param>
		/// <returns>A reference of the DataObject</returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid key = new Guid(dr[IdentificationColumn()].ToString());
			ProjectSharedStringValue obj = Root().Factory.CreateProjectSharedStringValue(key, this, this.IsReadOnly);
			// Refresh is skipped for checked-out or valid objects. Status read errors are
			// swallowed, as in ReportingPOVSettings.
			if (obj != null && !obj.IsValid && !obj.IsCheckedout)
				obj.Refresh(dr);

			try
			{			
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch(System.Exception)
			{}
			return obj;	
		}	
			
			
		/// <summary>
		/// This method creates a new instance of a ProjectSharedStringValue data object with a new key.
		/// </summary>
		/// <returns>Reference of the object.</returns>
		public ProjectSharedStringValue Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// This method creates a new instance of a ProjectSharedStringValue data object with the specified key.
		/// </summary>
		/// <param name ="id">Instance of a Guid that is the unique key for the member.</param>
		/// <returns>Reference of the object.</returns>
		public ProjectSharedStringValue Add(Guid id)
		{
			OnAccess();
			ProjectSharedStringValue ret = null;
			if (!IsReadOnly)
			{				
				ProjectSharedStringValue obj = Root().Factory.CreateProjectSharedStringValue(id , this, this.IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(EObjectStatus.New, true);
					// The parent ID is set before PostInitialize and before the member is added.
					obj.IDProjectSharedString = this.m_Parent.Identification();
					obj.PostInitialize();
					AddMemberToCollection(obj);
					ret = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return ret;
		}
		/// <summary>
		/// Gets a member by alternative index properties.
		/// </summary>
		/// <param name="Culture">Index property. ("Culture")</param>
		/// <returns>The matching object reference, otherwise null.</returns>
		public ProjectSharedStringValue this[string Culture]
		{
			get
			{
				
				ProjectLanguages objectCollection = Root().Factory.CreateProjectLanguages(null, IsReadOnly);
				string columnName = "Culture";
				// Single quotes are doubled so the culture stays one string literal inside the
				// where clause.
				string escapedCulture = (Culture == null) ? null : Culture.Replace("'", "''");
				string whereClause = WC_PREFIX + columnName + " = '" + escapedCulture + "'";
				objectCollection.Init(whereClause);
				// Only the first matching language is used. Members are compared by its Culture
				// with ordinal string equality, and the first match wins.
				if (objectCollection.Count > 0)
				{
					ProjectLanguage obj = objectCollection[0];
					ProjectSharedStringValue value = null;
					ProjectSharedStringValuesEnumerator enumerator=GetEnumerator();
					while(enumerator.MoveNext())	
					{						
						value = enumerator.Current;
						if (value.ProjectLanguage.Culture == obj.Culture)
						{
							return value;
						}
					}
					
				}
				// With no matching language or member, the indexer throws when
				// IndexerThrowsException is set, otherwise it returns null.
				if (Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), Culture);
				}
				return null;
			}
		}
		/*--START ITERATOR--*/
		/// <summary>
		/// This class wraps around the base dictionary enumerator and extends
		/// it by accessing items that are enumerators themselves.
		/// </summary>
		public class ProjectSharedStringValuesEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// This class wraps around the base dictionary enumerator and extends
			/// it by accessing items that are enumerators themselves.
			/// </summary>
			/// <param name="baseEnum">Enumerator instance.</param>
			public ProjectSharedStringValuesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator=baseEnum;
			}

			/// <summary>Instantiate and move to the next object in collection.</summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>Gets access to the current object in the list.</summary>
			public ProjectSharedStringValue Current
			{
				get
				{
					object objectEntry = baseEnumerator.Current;
					return (ProjectSharedStringValue) ((DictionaryEntry) objectEntry).Value; 
				}
			}

			/// <summary>Reinitializes the dictionary enumerator.</summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		/*--END ITERATOR--*/
	}
	
	//*********************** ProjectSharedMediaHistories ***************************
	
	/// <summary>
	/// This class is a collection for ProjectSharedMedia history objects.
	/// </summary>	
	public class ProjectSharedMediaHistories : DictionaryBase
	{			
		private IDictionary m_diction;

		private Root m_Root;
		private DataObjectBase m_Parent;



		internal ProjectSharedMediaHistories()
		{
			m_diction=this;
		}

		/// <summary>
		/// Checks whether a version is contained in the collection.
		/// </summary>
		/// <param name="key">Version number</param>
		/// <returns>True or false</returns> 
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>This method has no effect.</summary>			
		public void Clear()
		{
		}

		/// <summary>
		/// Initializes the collection with Root object reference and a parent reference
		/// </summary>
		/// <param name="root">Root object reference</param>
		/// <param name="Parent">Parent object reference or null</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;

			if (Parent != null)
				m_Parent = Parent;

			InitializeCollection();
		}

		/// <summary>Checks if the collection has data members and loads the collection with data members. Protected.</summary>		
		protected virtual bool InitializeCollection()
		{
			// The collection loads only while empty. Rows are keyed by StampVersion, and a
			// duplicate version makes Add throw.
			if (Count == 0)
			{
				GetMembers();				
				return true;
			}

			return false;			
		}
		
		/// <summary>Loads the actual data collection members.</summary>
		private void GetMembers()
		{
			try
			{
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{					
					ProjectSharedMediaHistory obj = CreateMember(dr);
					if (obj != null)
						AddMemberToCollection(obj);
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>Adds the object to the collection.</summary>
		/// <param name="Obj">An object reference.</param>		
		internal void AddMemberToCollection(ProjectSharedMediaHistory Obj)
		{						
			m_diction.Add(Obj.StampVersion, Obj);			
		}

		/// <summary>Gets a member by an index.</summary>
		/// <param name="index">Index of the member (starts with 0).</param>
		/// <returns>A ProjectSharedMedia reference.</returns>
		public ProjectSharedMediaHistory this[int index]
		{
			get
			{
				int i=-1;
				ProjectSharedMediaHistory ret=null;
				ProjectSharedMediaHistoriesEnumerator enumerator=GetEnumerator();
				while(enumerator.MoveNext())	
				{
					i++;
					ret=enumerator.Current;
					// The position follows hashtable enumeration order, not version order. An
					// index out of range returns null.
					if (i==index) 
						return ret;
				}
				return null;
			}
		}
		
		private ProjectSharedMediaHistoriesEnumerator GetEnumerator()
		{
			return new ProjectSharedMediaHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary>Gets a member by a timestamp.</summary>
		/// <param name="Index">Timestamp.</param>
		/// <returns>A ProjectSharedMedia reference.</returns>
		public ProjectSharedMediaHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>Gets a ProjectSharedMedia reference by a timestamp.</summary>
		/// <param name="TimeStamp">Timestamp</param>
		/// <returns>A ProjectSharedMedia reference.</returns>
		ProjectSharedMediaHistory TimeStamp(DateTime TimeStamp)
		{
			ProjectSharedMediaHistory ret=null;
			ProjectSharedMediaHistoriesEnumerator enumerator=GetEnumerator();
			while(enumerator.MoveNext())	
			{
				ret=enumerator.Current;
				
				if (ret!=null)
				{
					// The match is exact DateTime equality down to the tick.
					if (ret.StampTime.Equals(TimeStamp))
					{
						return ret;
					}
				}
			}
			return null;	
		}				

		/// <summary>Gets a ProjectSharedMedia reference by a version number.</summary>
		/// <param name="Version">Version</param>
		/// <returns>A ProjectSharedMedia reference.</returns>
		public ProjectSharedMediaHistory GetHistoryByVersion(int Version)
		{
			ProjectSharedMediaHistory ret=null;
			ProjectSharedMediaHistoriesEnumerator enumerator=GetEnumerator();
			while(enumerator.MoveNext())
			{
				ret=enumerator.Current;
				if (ret.StampVersion==Version)
				{
					return ret;
				}
			}
			return null;	
		}


		/// <summary>Creates a new object instance. Protected</summary>
		/// <param name="dr">DataRow with data. Can be null, then all properties are default.</param>
		/// <returns>A reference of the DataObject</returns>
		protected internal ProjectSharedMediaHistory CreateMember(DataRow dr)
		{
			ProjectSharedMediaHistory mb = m_Root.Factory.CreateProjectSharedMediaHistory(m_Root, m_Parent);
			if (mb != null)
				mb.RefreshStamp(dr);
			
			return mb;
		}

		
		/// <summary>
		/// This class wraps around the base dictionary enumerator and extends
		/// it by accessing the items what themselves are enumerators for example.
		/// </summary>
		public class ProjectSharedMediaHistoriesEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>This class wraps around the base dictionary enumerator and extends
			/// it by accessing the items what themselves are enumerators for example.
			/// </summary>
			/// <param name="baseEnum">Enumerator instance.</param>
			public ProjectSharedMediaHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator=baseEnum;
			}

			/// <summary>Instantiate and move to the next object in collection.</summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>Gets access to the current object in the list.</summary>
			public ProjectSharedMediaHistory Current
			{
				get
				{
					object current=baseEnumerator.Current;
					return (ProjectSharedMediaHistory) ((DictionaryEntry) current).Value; 
				}
			}

			/// <summary>Reinitialize the dictionary enumerator.</summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
