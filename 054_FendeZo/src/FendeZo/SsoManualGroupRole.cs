using System;
using System.ComponentModel;
using System.Data;
using System.CodeDom.Compiler;
using System.Collections;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Xml;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.SSO;
using AlnoLix.ServerConnect;
using AlnoLix.Tools.Log;

namespace FendeZo
 {
 	/// <summary>
	/// The collection object for data type SsoManualGroupRole
	/// </summary>
	[ComVisible(true), Guid("89f15d21-dd76-44f0-82da-643b50d33f3a"), ClassInterface(ClassInterfaceType.AutoDual), Description("The collection object for data type SsoManualGroupRole")]
	public class SsoManualGroupRoles : DataCollectionBase
	{
		///<summary>
		///Returns the name of the data type
		///</summary>
		[ComVisible(false)]
		public override string ObjectType()
		{
			// The collection and its members use the type name SsoRoleAuthenticationObj, not the
			// class name. Keep this string in step with SsoManualGroupRole.OBJECT_TYPE.
			return "SsoRoleAuthenticationObj";
		}
		///<summary>
		///returns the column name of the identification column
		///</summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		///<summary>
		///Returns true if the collection holds SSO members
		///</summary>
		internal override bool IsSsoMember()
		{
			return true;
		}
		///<summary>
		///Objects whose parents are references can have a different parent type
		///</summary>
		internal override bool MultipleParentType()
		{
			return true;
		}
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		///<summary>
		///constructor
		///</summary>
		protected internal SsoManualGroupRoles(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}
		/// <summary>
		/// The parent is a SsoManualGroup or a SsoRole, so it is exposed only as DataObjectBase.
		/// </summary>
		internal DataObjectBase Parent
		{
			get
			{
				return this.m_Parent;
			}
		}
		///<summary>
		///Returns the object of the collection according to the specified data row.
		///</summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{			
			// The ID column must hold a GUID string. Otherwise the Guid constructor throws a
			// FormatException, which is not caught here.
			System.Guid key = new Guid(dr[IdentificationColumn()].ToString());
			SsoManualGroupRole item = Root.Factory.CreateSsoManualGroupRole(key, this, IsReadOnly);
			if (item != null)
			{
				// A valid checked-out item is not refreshed from the row, so its local edits are
				// kept.
				if (!item.IsValid || !item.IsCheckedout)
					item.Refresh(dr);
			}
			EObjectStatus nStatus;
			// Any failure while applying StampStatus, such as a missing column or a null item, is
			// swallowed, and the item is returned without that status.
			try
			{
				nStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				item.InitStatus(nStatus,false);
				item.PostInitialize();
			}
			catch (Exception)
			{
				//ignore
			}
			return item;
		}
		///<summary>
		///Creates a new SsoManualGroupRole object and adds it to the collection
		///</summary>
		[DispId(50010), Description("Create a new SsoManualGroupRole object and add it to the collection")]
		public SsoManualGroupRole Add()
		{
			try
			{
				OnAccess();
				SsoManualGroupRole result = null;
				if (!IsReadOnly)
				{
					System.Guid guid = System.Guid.NewGuid();
					SsoManualGroupRole item = this.Root.Factory.CreateSsoManualGroupRole(guid, this, IsReadOnly);
					if (item != null)
					{
						// ESTATUS_FORCEINSERT marks the item as a new row to insert.
						item.InitStatus(EObjectStatus.New,true);
						// The exact parent type decides which link is filled in. A parent of any
						// other type, including a subclass, sets neither link, and the matching
						// getter later throws EmptyMemberPropertyException.
						if (m_Parent.GetType() == typeof(SsoManualGroup))
							item.SsoManualGroup = (SsoManualGroup)m_Parent;
						if (m_Parent.GetType() == typeof(SsoRole))
							item.SsoRole = (SsoRole)m_Parent;
						// PostInitialize runs after the link is set and before the item joins the
						// collection.
						item.PostInitialize();
						result = item;
						AddMemberToCollection(item);
					}
				}
				else
					throw new CollectionIsReadOnlyException (this.ObjectType());
				return result;
			}
			catch(Exception ex)
			{
			    throw new COMTreeException(ex);
			}
		}
		///<summary>
		/// Returns a SsoManualGroupRole object by key. the function returns an exception if the key does not exist.
		///</summary>
		[DispId(50000), Description("Returns a SsoManualGroupRole object by key. the function returns an exception if the key does not exist.")]
		public SsoManualGroupRole ItemByGuid(string key)
		{
			try
			{
				// A malformed key makes the Guid constructor throw. That and a missing key both
				// reach the caller as COMTreeException.
				CheckTimeStamp();
				OnAccess();
				Object obj = m_Collection[new System.Guid(key)];
				if (obj == null)
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				return (SsoManualGroupRole)obj;
			}
			catch(Exception ex)
			{
			    throw new COMTreeException(ex);
			}
		}
		///<summary>
		/// Returns a SsoManualGroupRole object by key. the function returns an exception if the key does not exist.
		///</summary>
		internal SsoManualGroupRole ItemByGuid(System.Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				Object obj = m_Collection[key];
				if (obj == null)
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				return (SsoManualGroupRole)obj;
			}
			catch(Exception ex)
			{
			    throw new COMTreeException(ex);
			}
		}
		///<summary>
		///Returns a strongly typed enumerator of SsoManualGroupRole objects. This enumerator is not intended to be used from outside of this DLL.
		///</summary>
		internal SsoManualGroupRolesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoManualGroupRolesEnumerator(this.m_Collection.Values.GetEnumerator());
		}
		///<summary>
		/// Used to create typesafety and named individual enumerators. This enumerator is not intended to be used from outside of this DLL.
		///</summary>
		internal class SsoManualGroupRolesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public SsoManualGroupRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public SsoManualGroupRole Current
			{
				get{Object obj = baseEnumerator.Current; return (SsoManualGroupRole)obj;}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
 		/// <summary>
		/// Returns a SsoManualGroupRole object by numeric index. The function returns null if no SsoManualGroupRole object with the given index was found.
		/// </summary>
		[DispId(50001), Description("Returns a SsoManualGroupRole object by numeric index. The function returns null if no SsoManualGroupRole object with the given index was found.")]			
		public SsoManualGroupRole Item(int Index)
		{
			try
			{
				// Walks the members in the underlying collection's enumeration order, so each call
				// costs up to Count steps. An index below 0, or at or beyond Count, returns null.
				int i = -1;
				SsoManualGroupRole obj = null;
						
				SsoManualGroupRolesEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					i = i + 1;
					obj = enumerator.Current;
					if (i == Index)
						return obj;
				}
				return null;
			}
			catch(Exception ex)
			{
			    throw new COMTreeException(ex);
			}
		}
 		/// <summary>
		/// Returns the deleted SsoManualGroupRoles which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[DispId(50005), Description ("Returns the deleted SsoManualGroupRoles which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoManualGroupRoles Trashcan() 
		{ 	
			try
			{	
				CheckTimeStamp();
				OnAccess();
				// The result is a read-only, parentless collection flagged as trash.
				SsoManualGroupRoles tempCollection = new SsoManualGroupRoles(null, true);
				tempCollection.m_isTrash = true;
				tempCollection.SetRoot( Root ); 
				foreach (System.Collections.DictionaryEntry de in m_trashcan) 
				{
					SsoManualGroupRole dataObject = (SsoManualGroupRole)de.Value;
					if (dataObject != null) 
						tempCollection.m_Collection.Add(dataObject.Identification(), dataObject);
				}
				// The trashcan is filled from the store only when the in-memory one is empty. The
				// loaded objects are cached in m_trashcan for later calls, and load errors are
				// logged and otherwise ignored.
				if (tempCollection.Count == 0) 
				{
					try 
					{
						tempCollection.Refresh(true);
						foreach (DataObjectBase dataObject in tempCollection) 
							m_trashcan[dataObject.Identification()] = dataObject;
					}
					catch (Exception exc) 
					{
						LOG.WriteError(exc);
						// ignore all kind of errors
					}
				}
				// An empty trashcan yields null, not an empty collection.
				return tempCollection.Count > 0 ? tempCollection : null;
			}
			catch(Exception ex)
			{
			    throw new COMTreeException(ex);
			}
		}
	}			
 /// <summary>
	/// Map of SSO role to authentication objects
	/// </summary>
	[ComVisible(true), Guid("c282b7d2-f369-4902-8eb0-9e3bf0850868"), ClassInterface(ClassInterfaceType.AutoDual), Description("Map of SSO role to authentication objects")]
	public class SsoManualGroupRole : DataObjectBase
	{
 		///<summary>
		///returns the name of the data type
		///</summary>
		[ComVisible(false)]
		public override string ObjectType()
		{
			// The type name is SsoRoleAuthenticationObj rather than the class name, matching the
			// collection's ObjectType.
			return OBJECT_TYPE;
		}
		///<summary>
		///returns the name of the data type
		///</summary>
		[ComVisible(false)]
		static new public string ObjectName()
		{
			return OBJECT_TYPE;
		}
		///<summary>
		///type name constants
		///</summary>
		internal const string OBJECT_TYPE = "SsoRoleAuthenticationObj";
		///<summary>
		///data type of the object group
		///</summary>
		internal const bool OBJECTGROUP_SSO = true;
		///<summary>
		///Identification column
		///</summary>
		internal const string MEMBER_ID = "ID";
		///<summary>
		///member names
		///</summary>
		internal const string MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
		internal const string MEMBER_IDROLE = "IDRole";
		private System.Guid m_ID;
		///<summary>
		///member variables
		///</summary>
		 
		private System.Guid m_IDCombAuthObj = System.Guid.Empty;
		private System.Guid m_IDRole = System.Guid.Empty;
 		///<summary>
		///constructor
		///</summary>
		protected internal SsoManualGroupRole( DataCollectionBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}
 		///<summary>
		///Returns the identification value
		///</summary>
		 [ComVisible(false)]
		public override System.Guid Identification() 
		{ 
			return m_ID; 
		}
 		///<summary>
		///Sets the identification value
		///</summary>
		internal override void Identification(System.Guid ID) 
		{ 
			m_ID = ID; 
		}
 		///<summary>
		///returns the column name of the identification column
		///</summary>
		override internal string IdentificationColumn()
		{
			return MEMBER_ID;
		}
 		///<summary>
		///Returns true if the object is an SSO member
		///</summary>
		internal override bool IsSsoMember()
		{	
			return true;
		}
		///<summary>
		///Objects whose parents are reference can have different parent types
		///</summary>
		internal override bool MultipleParentType()
		{
			return true;
		}
 		///<summary>
		///Returns the name of the object in the collection
		///</summary>
		[ComVisible(false)]
		public override string IdentificationName() 
		{ 
			// Members have no name; they are identified only by ID.
			return string.Empty;
		}
		///<summary>
		///refresh child collections after refresh of this object
		///</summary>
		protected override void RefreshCollections()
		{
			// This type has no child collections, so there is nothing to refresh after the ID
			// check.
			if (ID == System.Guid.Empty.ToString())
				return;

		}
		///<summary>
		///Indicates whether the member name must be unique in its collection or not
		///</summary>
		protected override bool MakeNameUnique()
		{
			return false; 
		}
		///<summary>
		///Clears all member variables to their default values
		///</summary>
		protected internal override void Clear()
		{
			base.Clear();

			// m_ID is not reset here.
			m_IDCombAuthObj = System.Guid.Empty;//NOT NULL
			m_IDRole = System.Guid.Empty;//NOT NULL

		}
		///<summary>
		///Intenal Refresh function.
		///</summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDCombAuthObj = DWConvertion.ToGuid(dr[MEMBER_IDCOMBAUTHOBJ].ToString());
			m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());

		}
		///<summary>
		///Internal update function.
		///</summary>
		override protected void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			if (!LazyLoaded()) 
				LoadLazyProperties(true);

			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;

		}
		///<summary>
		///Intenal lazy loading function.
		///</summary>
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}
		///<summary>
		///updates the child collections
		///</summary>
		internal override bool UpdateWithChildCollections(Boolean recursive, Boolean throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
						return false;
				}
			}
			return true;
		}
		/// <summary>
		/// read-only ID of the data object
		/// </summary>
		[DispId(50000), Description("read-only ID of the data object")]
		public System.String ID
		{
			get
			{
				return m_ID.ToString();
			}
		}
		/// <summary>
		/// Returns the parent object.
		/// </summary>
		[DispId(50001), Description ("Returns the parent object.")]
		public new SsoManualGroupRoles Parent
		{
			get
			{
				OnAccess();
				return (SsoManualGroupRoles)m_Parent;
			}
		}
		/// <summary>
		/// return the SsoManualGroupRoleHistories collection
		/// </summary>
		[DispId(50002), Description("return the SsoManualGroupRoleHistories collection")]
		new public SsoManualGroupRoleHistories History
		{
			get
			{
				try
				{
					SsoManualGroupRoleHistories tempCollection = new SsoManualGroupRoleHistories(this.Root);
					tempCollection.Init(this);
					return tempCollection;
				}
				catch (System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
 		/// <summary>
		/// Referenced ID of the authentication objects
		/// </summary>
		[DispId(110), Description("Referenced ID of the authentication objects")] 
		public SsoManualGroup SsoManualGroup
		{
			get
			{
				try
				{
					// Each read loads a fresh, parentless SsoManualGroups collection filtered on
					// the referenced ID. An empty link throws EmptyMemberPropertyException, and
					// every error reaches the caller as COMTreeException.
					if (m_IDCombAuthObj != System.Guid.Empty)
					{
						SsoManualGroups members = this.Root.Factory.CreateSsoManualGroups(null, IsReadOnly);
						members.Init(WC_PREFIX + "ID='" + m_IDCombAuthObj.ToString().ToUpper() + "'");
						return members.ItemByGuid(m_IDCombAuthObj);
					}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoManualGroup");
				}
				catch(Exception ex)
				{
				    throw new COMTreeException(ex);
				}
			}
			set
			{
				try
				{
					if (CanChange(true))
					{	
				// Each else pairs with the nearest if. A group from another Root throws
				// InconsistentMemberPropertyException, and null throws
				// DWCoreEmptyArgumentException. SetChanged runs only after a successful
				// assignment.
				if (value != null)
				if (this.Root == value.Root)
				    m_IDCombAuthObj = value.Identification();
				else
				    throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
				    this.ObjectType(), this.Root.CosID, value.Root.CosID);
				else
				    throw new DWCoreEmptyArgumentException("SsoManualGroup");
						SetChanged();
					}
				}
				catch(Exception ex)
				{
				    throw new COMTreeException(ex);
				}
			}
		}
 		/// <summary>
		/// Referenced ID of the role
		/// </summary>
		[DispId(120), Description("Referenced ID of the role")] 
		public SsoRole SsoRole
		{
			get
			{
				try
				{
					// Same rules as SsoManualGroup: a fresh lookup on each read, and an empty link
					// throws.
					if (m_IDRole != System.Guid.Empty)
					{
						SsoRoles members = this.Root.Factory.CreateSsoRoles(null, IsReadOnly);
						members.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
						return members.ItemByGuid(m_IDRole);
					}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoRole");
				}
				catch(Exception ex)
				{
				    throw new COMTreeException(ex);
				}
			}
			set
			{
				try
				{
					if (CanChange(true))
					{	
				// Same checks as the SsoManualGroup setter: the role must share this object's Root
				// and must not be null.
				if (value != null)
				if (this.Root == value.Root)
				    m_IDRole = value.Identification();
				else
				    throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
				    this.ObjectType(), this.Root.CosID, value.Root.CosID);
				else
				    throw new DWCoreEmptyArgumentException("SsoRole");
						SetChanged();
					}
				}
				catch(Exception ex)
				{
				    throw new COMTreeException(ex);
				}
			}
		}
	}
}
