using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Reflection;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using dw = FendeZo; 

namespace FendeZo
{
	#region PermissionTypes Collection
	
	/// <summary>
	/// The collection object for data type PermissionType
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("The collection object for data type PermissionType")]
	[Guid("25af6c40-c591-4b15-818f-9a2aa74ad860")]
	public class PermissionTypes: dw.DataCollectionBase
	{
		#region Construction
		/// <summary>
		/// override the constructor which creates nothing
		/// </summary>
		protected internal PermissionTypes( dw.DataObjectBase Parent, bool ReadOnly ):base( Parent, ReadOnly )
		{}
		#endregion

		#region GetStrongEnumerator
        internal PermissionTypesEnumerator GetStrongEnumerator()
        {
			// The timestamp check and access hook run before every enumeration, so all lookups
			// built on this enumerator see them first.
			CheckTimeStamp();
			OnAccess();
			return new PermissionTypesEnumerator( m_Collection.Values.GetEnumerator());
		}
		#endregion	

		#region Methods
		/// <summary>
		/// Returns a PermissionType object by key. the function returns an exception if the key does not exist.
		/// </summary>
		/// <param name="key">The string version of a Guid</param>
		[DispId(50000)]
		[Description("Returns a PermissionType object by key. the function returns an exception if the key does not exist.")]
		public PermissionType ItemByGuid( string key )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
                // A key that is not a well-formed Guid string, or a null key, fails in the Guid
                // constructor. Like the missing-member case, it reaches COM callers as a
                // COMTreeException.
                Object rVal = m_Collection[new Guid(key)];
				// A missing key reads as null and is turned into an exception, so callers never
				// receive null from this method.
				if( rVal == null )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
				else
					return (PermissionType) rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		internal PermissionType ItemByGuid( Guid key )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				Object rVal = m_Collection[key];
				if( rVal == null )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
				else
					return (PermissionType) rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		/// <summary>
		/// Returns a PermissionType object by numeric index. The function returns null if no PermissionType object with the given index was found.
		/// </summary>
		/// <param name="Index"></param>
		[DispId(50001)]
		[Description("Returns a PermissionType object by numeric index. The function returns null if no PermissionType object with the given index was found.")]
		public PermissionType Item( int Index )
		{
			try
			{
				// Index is zero-based and counted in the enumeration order of the inner
				// collection. A negative index or one at or beyond Count returns null instead of
				// throwing. Each call walks from the start, so looping over all positions costs
				// quadratic time.
				int i = -1;
				PermissionType rObj = null;
				PermissionTypesEnumerator sTEnum = GetStrongEnumerator();
				while( sTEnum.MoveNext() )
				{
					i++;
					rObj = sTEnum.Current;
					if( i == Index)
					{
						return rObj;
					}
				}
				return null;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}

		/// <summary>
		/// Returns a PermissionType by name. Returns an exception if no PermissionType object with name memberName was found.
		/// </summary>
		/// <param name="memberName">the member's name</param>
		/// <returns>member object</returns>
		[DispId(50002)]
		[Description("Returns a PermissionType by name. Returns an exception if no PermissionType object with name memberName was found.")]
		public PermissionType ItemByName ( string memberName )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				PermissionType rObj= Name( memberName );	
				if( rObj == null )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), memberName );
				else
					return rObj;	
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}

		/// <summary>
		/// Tests if the member with the name is contained in this collection.
		/// </summary>
		/// <param name="name">The name of a PermissionType</param>
		/// <returns>True if PermissionType is in collection</returns>
		[DispId(50003)]
		[Description("Tests if the member with the name is contained in this collection.")]
		public bool ContainsName( string name )
		{
			return (Name(name) != null);
		}

		/// <summary>
		/// Returns a PermissionType by name.
		/// </summary>
		/// <param name="membername">the name of a PermissionType</param>
		PermissionType Name( string membername )
		{
			// A null name matches nothing, so ContainsName(null) is false and ItemByName(null)
			// throws the missing-member exception.
			if( membername == null )
				return null;
			PermissionType rObj= null;
			PermissionTypesEnumerator sTEnum = GetStrongEnumerator();
			while( sTEnum.MoveNext() )
			{
				rObj = sTEnum.Current;		
				// The comparison is case-insensitive by upper-casing both sides. With duplicate
				// names differing only in case, the first one enumerated wins.
				if( rObj != null &&
					rObj.Name != null &&
					rObj.Name.ToUpper().Equals( membername.ToUpper() )
					)
				{
					return rObj;
				}
			}
			return null;
		}

		/// <summary>
		/// Returns the deleted PermissionTypes which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		/// <returns>null or PermissionTypes</returns>
		[DispId(50005)]
		[Description("Returns the deleted PermissionTypes which were moved to the trashcan. A checkin empties the trashcan.")]
		public PermissionTypes Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// The trash view is read-only and has no parent. It gets this collection's Root so
				// that Refresh and the factory can still reach the object tree.
				PermissionTypes trash = new PermissionTypes( null, true);
				trash.m_isTrash = true;
				trash.SetRoot(this.Root);
				foreach( DictionaryEntry kvp in m_trashcan )
				{
					PermissionType obj = (PermissionType) kvp.Value;
					if( obj != null )
					{
						trash.m_Collection.Add( obj.Identification(), obj );
					}
				}
				if( trash.Count == 0 )
				{
					try
					{
						// Runs only when the cache gave nothing. It loads deleted members from the
						// store and copies them back into m_trashcan, so the next call is served
						// from the cache without reloading. A failed load is logged rather than
						// thrown, so the caller then gets null.
						trash.Refresh(true);
						foreach (DataObjectBase member in trash)
						{
							m_trashcan[member.Identification()] = member;
						}
					}
					catch( Exception ex )
					{
						Log.LOG.WriteError( ex );
					}
				}

				// An empty trashcan is reported as null, never as an empty collection.
				if( trash.Count == 0 )
					return null;
				else
					return trash;
			}
			catch( Exception ex )
			{
				throw new COMTreeException(ex);
			}
		}
		#endregion

		#region Properties
		#endregion

		#region Internal Overrides
		/// <summary>
		///  The runtime classname
		/// </summary>
		/// <returns></returns>
		[ComVisible(false)]
		public override string ObjectType()
		{
			return "PermissionType";
		}
		/// <summary>
		/// The module identification column name
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// if this is an SSO collection
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return false;
		}
		/// <summary>
		/// multiple parent types supported
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			// Members of this collection may belong to more than one parent type.
			return true;
		}
		/// <summary>
		/// Servercheckout is disabled for this item. Checkout / Checkin are unnecessary
		/// </summary>
		/// <returns></returns>
		internal override bool CheckoutEnabled()
		{
			// With checkout disabled, checkin and checkout are not needed for PermissionType
			// members.
			return false;
		}

		/// <summary>
		/// Create a new PermissionType
		/// </summary>
		/// <param name="dr"></param>
		/// <returns></returns>
		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			// The ID column must hold a Guid string; anything else throws before a member is
			// created.
			Guid tmpGuid = new Guid(dr[IdentificationColumn()].ToString() );
			PermissionType tmpObj = Root.Factory.CreatePermissionType( tmpGuid,this, IsReadOnly );
			if( tmpObj != null)
			{
				// Checkout is disabled for this collection, so a stored member is reloaded from
				// the row unless it is both valid and checked out.
				if( !tmpObj.IsValid || !tmpObj.IsCheckedout )
					tmpObj.Refresh( dr );
			}
			try
			{
				// Every loaded PermissionType is marked as the current record regardless of the
				// row, because this collection never takes part in checkout. Errors here are
				// swallowed and the member is still returned.
				AlnoLix.ServerAPI.Database.EObjectStatus objStatus = AlnoLix.ServerAPI.Database.EObjectStatus.New;
				tmpObj.InitStatus(objStatus, false);
				tmpObj.PostInitialize();
			}
			catch(Exception)
			{}
            return tmpObj;
		}
		#endregion

		#region External Methods
		/// <summary>
		/// Create a new PermissionType object and add it to the collection
		/// </summary>
		[DispId(50010)]
		[Description("Create a new PermissionType object and add it to the collection")]
		public PermissionType Add()
		{
			try
			{
				OnAccess();
				PermissionType rVal = null;
				// A read-only collection throws CollectionIsReadOnlyException, wrapped like every
				// other failure in a COMTreeException.
				if( !this.IsReadOnly )
				{
					// Each new member gets a fresh Guid as its identification before it is
					// created.
					Guid guid = Guid.NewGuid();
					PermissionType tmpObj = Root.Factory.CreatePermissionType( guid, this, IsReadOnly );
					if( tmpObj != null)
					{
						// Marked as a new record before PostInitialize and before it joins the
						// collection.
						tmpObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
						tmpObj.PostInitialize();
						AddMemberToCollection( tmpObj );
						rVal = tmpObj;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				// Remains null if the factory returned no object; no exception is raised for that
				// case.
				return rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}

		/// <summary>
		/// Returns a PermissionType by enum. Returns an exception if no PermissionType object for this enum was found.
		/// </summary>
		/// <param name="enumPermissionType">the PermissionType's enum value</param>
		/// <returns>member object</returns>
		[DispId(50040)]
		[Description("Returns a PermissionType by enum. Returns an exception if no PermissionType object for this enum was found.")]
		public PermissionType GetPermissionType ( EPermissionType enumPermissionType )
		{
			try
			{
                EnumMetaIdentificationAttribute tmpAttribut = null;
				#region Get metadata
				Type type = typeof(EPermissionType);
				// GetField looks the member up by its enum name. A value with no named member,
				// such as an out-of-range integer passed over COM, formats as a number, so fInfo
				// is null and the failure surfaces as a COMTreeException.
				FieldInfo fInfo = type.GetField(enumPermissionType.ToString());
				Object[] tmpArray = fInfo.GetCustomAttributes(false);
				// If the attribute appears more than once, the last one found wins.
				for (int z = 0; z < tmpArray.Length ; z++)
				{
					if (tmpArray[z].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						tmpAttribut = (EnumMetaIdentificationAttribute)tmpArray[z];             
					}				
				}
				#endregion

				Guid tmpGuid ;
				if (tmpAttribut != null)
				{
					tmpGuid = new Guid(tmpAttribut.ID);
				}
				else
				{
					// An enum member without EnumMetaIdentificationAttribute is not rejected here;
					// the lookup below decides whether a member exists.
					tmpGuid = Guid.Empty;
				}
				// The Guid overload throws MemberDoesNotExistOrIsNotAccessibleException when the
				// key is absent, so this method never returns null for a missing member.
				return ItemByGuid( tmpGuid );	 

			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		#endregion

		#region Internals
		/// <summary>
		/// A wrapper object for the inner enumerator of this collection
		/// </summary>
		internal class PermissionTypesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			/// <summary>
			/// create the PermissionTypesEnumerator
			/// </summary>
            /// <param name="baseEnum"></param>
            public PermissionTypesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                // The wrapper adds only a typed Current. It shares position and validity with the
                // enumerator it wraps.
                baseEnumerator = baseEnum;
			}

			/// <summary>
			/// test if move to nex member and inc the pointer
			/// </summary>
			/// <returns>true: another member is available</returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// retrieve the current strong PermissionType Object from this enumeration sequence
			/// </summary>
			public PermissionType Current	
			{
				get
				{
                    object tmp = baseEnumerator.Current;
					// The cast throws InvalidCastException if the inner collection holds anything
					// other than a PermissionType.
					return (PermissionType) tmp;
				}
			}
			/// <summary>
			/// resets the enumerator object
			/// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
		}
		#endregion
	}
	
	#endregion
}
namespace FendeZo
{
	#region AuthorizationObjectRepositoryRoles Collection
	
	/// <summary>
	/// The collection object for data type AuthorizationObjectRepositoryRole
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("The collection object for data type AuthorizationObjectRepositoryRole")]
	[Guid("fbe051fa-8859-4b68-9fe1-38c84526fe05")]
	public class AuthorizationObjectRepositoryRoles: dw.DataCollectionBase
	{
		#region Construction
		/// <summary>
		/// override the constructor which creates nothing
		/// </summary>
		protected internal AuthorizationObjectRepositoryRoles( dw.DataObjectBase Parent, bool ReadOnly ):base( Parent, ReadOnly )
		{}
		#endregion

		#region GetStrongEnumerator
        internal AuthorizationObjectRepositoryRolesEnumerator GetStrongEnumerator()
        {
			CheckTimeStamp();
			OnAccess();
			return new AuthorizationObjectRepositoryRolesEnumerator( m_Collection.Values.GetEnumerator());
		}
		#endregion	

		#region Methods
		/// <summary>
		/// Returns a AuthorizationObjectRepositoryRole object by key. the function returns an exception if the key does not exist.
		/// </summary>
		/// <param name="key">The string version of a Guid</param>
		[DispId(50000)]
		[Description("Returns a AuthorizationObjectRepositoryRole object by key. the function returns an exception if the key does not exist.")]
		public AuthorizationObjectRepositoryRole ItemByGuid( string key )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
                // A malformed or null key fails in the Guid constructor and is rethrown as a
                // COMTreeException.
                Object rVal = m_Collection[new Guid(key)];
				if( rVal == null )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
				else
					return (AuthorizationObjectRepositoryRole) rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		internal AuthorizationObjectRepositoryRole ItemByGuid( Guid key )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				Object rVal = m_Collection[key];
				if( rVal == null )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
				else
					return (AuthorizationObjectRepositoryRole) rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		/// <summary>
		/// Returns a AuthorizationObjectRepositoryRole object by numeric index. The function returns null if no AuthorizationObjectRepositoryRole object with the given index was found.
		/// </summary>
		/// <param name="Index"></param>
		[DispId(50001)]
		[Description("Returns a AuthorizationObjectRepositoryRole object by numeric index. The function returns null if no AuthorizationObjectRepositoryRole object with the given index was found.")]
		public AuthorizationObjectRepositoryRole Item( int Index )
		{
			try
			{
				// Zero-based position in enumeration order. Out-of-range values return null, and
				// every call walks from the first member.
				int i = -1;
				AuthorizationObjectRepositoryRole rObj = null;
				AuthorizationObjectRepositoryRolesEnumerator sTEnum = GetStrongEnumerator();
				while( sTEnum.MoveNext() )
				{
					i++;
					rObj = sTEnum.Current;
					if( i == Index)
					{
						return rObj;
					}
				}
				return null;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}

		/// <summary>
		/// Returns the deleted AuthorizationObjectRepositoryRoles which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		/// <returns>null or AuthorizationObjectRepositoryRoles</returns>
		[DispId(50005)]
		[Description("Returns the deleted AuthorizationObjectRepositoryRoles which were moved to the trashcan. A checkin empties the trashcan.")]
		public AuthorizationObjectRepositoryRoles Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				AuthorizationObjectRepositoryRoles trash = new AuthorizationObjectRepositoryRoles( null, true);
				trash.m_isTrash = true;
				trash.SetRoot(this.Root);
				foreach( DictionaryEntry kvp in m_trashcan )
				{
					AuthorizationObjectRepositoryRole obj = (AuthorizationObjectRepositoryRole) kvp.Value;
					if( obj != null )
					{
						trash.m_Collection.Add( obj.Identification(), obj );
					}
				}
				if( trash.Count == 0 )
				{
					try
					{
						// Loaded only when the cached trashcan is empty. Loaded members are cached
						// back into m_trashcan, and a load failure is logged and yields null.
						trash.Refresh(true);
						foreach (DataObjectBase member in trash)
						{
							m_trashcan[member.Identification()] = member;
						}
					}
					catch( Exception ex )
					{
						Log.LOG.WriteError( ex );
					}
				}

				if( trash.Count == 0 )
					return null;
				else
					return trash;
			}
			catch( Exception ex )
			{
				throw new COMTreeException(ex);
			}
		}
		#endregion

		#region Properties
		#endregion

		#region Internal Overrides
		/// <summary>
		///  The runtime classname
		/// </summary>
		/// <returns></returns>
		[ComVisible(false)]
		public override string ObjectType()
		{
			return "AuthorizationObjectRepositoryRole";
		}
		/// <summary>
		/// The module identification column name
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// if this is an SSO collection
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return false;
		}
		/// <summary>
		/// multiple parent types supported
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}
		/// <summary>
		/// Servercheckout is not disabled for this item. Checkout / Checkin are necessary
		/// </summary>
		/// <returns></returns>
		internal override bool CheckoutEnabled()
		{
			// Members must be checked out before changes; CreateMember then keeps a checked-out
			// member's in-memory state.
			return true;
		}

		/// <summary>
		/// Create a new AuthorizationObjectRepositoryRole
		/// </summary>
		/// <param name="dr"></param>
		/// <returns></returns>
		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			// The ID column must hold a Guid string; anything else throws before a member is
			// created.
			Guid tmpGuid = new Guid(dr[IdentificationColumn()].ToString() );
			AuthorizationObjectRepositoryRole tmpObj = Root.Factory.CreateAuthorizationObjectRepositoryRole( tmpGuid,this, IsReadOnly );
			if( tmpObj != null)
			{
				// A valid member that is checked out keeps its in-memory state; only invalid or
				// not checked-out members are reloaded from the row, so pending local edits are
				// not overwritten by the stored values.
				if( !tmpObj.IsValid || !tmpObj.IsCheckedout )
					tmpObj.Refresh( dr );
			}
			try
			{
				// The status comes from the row's StampStatus column as an integer cast to the
				// enum. A missing column, DBNull or non-numeric value throws, and the catch below
				// swallows it. The member is then returned without InitStatus or PostInitialize
				// having run.
				AlnoLix.ServerAPI.Database.EObjectStatus objStatus = (AlnoLix.ServerAPI.Database.EObjectStatus) Convert.ToInt32( dr["StampStatus"] );
				tmpObj.InitStatus(objStatus, false);
				tmpObj.PostInitialize();
			}
			catch(Exception)
			{}
            return tmpObj;
		}
		#endregion

		#region External Methods
		/// <summary>
		/// Create a new AuthorizationObjectRepositoryRole object and add it to the collection
		/// </summary>
		[DispId(50010)]
		[Description("Create a new AuthorizationObjectRepositoryRole object and add it to the collection")]
		public AuthorizationObjectRepositoryRole Add()
		{
			try
			{
				OnAccess();
				AuthorizationObjectRepositoryRole rVal = null;
				if( !this.IsReadOnly )
				{
					Guid guid = Guid.NewGuid();
					AuthorizationObjectRepositoryRole tmpObj = Root.Factory.CreateAuthorizationObjectRepositoryRole( guid, this, IsReadOnly );
					if( tmpObj != null)
					{
						tmpObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
						// The role is linked only when the parent's exact runtime type is
						// RepositoryRole, not a subclass. It is assigned before PostInitialize and
						// AddMemberToCollection, so both run with the role already set.
						if( m_Parent.GetType() == typeof( RepositoryRole ) )
						{
							tmpObj.RepositoryRole = (RepositoryRole) m_Parent;
						}
						tmpObj.PostInitialize();
						AddMemberToCollection( tmpObj );
						rVal = tmpObj;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				return rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		#endregion

		#region Internals
		/// <summary>
		/// A wrapper object for the inner enumerator of this collection
		/// </summary>
		internal class AuthorizationObjectRepositoryRolesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			/// <summary>
			/// create the AuthorizationObjectRepositoryRolesEnumerator
			/// </summary>
            /// <param name="baseEnum"></param>
            public AuthorizationObjectRepositoryRolesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
			}

			/// <summary>
			/// test if move to nex member and inc the pointer
			/// </summary>
			/// <returns>true: another member is available</returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// retrieve the current strong AuthorizationObjectRepositoryRole Object from this enumeration sequence
			/// </summary>
			public AuthorizationObjectRepositoryRole Current	
			{
				get
				{
                    object tmp = baseEnumerator.Current;
					return (AuthorizationObjectRepositoryRole) tmp;
				}
			}
			/// <summary>
			/// resets the enumerator object
			/// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
		}
		#endregion
	}
	
	#endregion
}
namespace FendeZo
{
	#region AleaRolePermissions Collection
	
	/// <summary>
	/// The collection object for data type AleaRolePermission
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("The collection object for data type AleaRolePermission")]
	[Guid("8a4fdaf9-5de1-4adc-83a1-1530e417e6c7")]
	public class AleaRolePermissions: dw.DataCollectionBase
	{
		#region Construction
		/// <summary>
		/// override the constructor which creates nothing
		/// </summary>
		protected internal AleaRolePermissions( dw.DataObjectBase Parent, bool ReadOnly ):base( Parent, ReadOnly )
		{}
		#endregion

		#region GetStrongEnumerator
        internal AleaRolePermissionsEnumerator GetStrongEnumerator()
        {
			CheckTimeStamp();
			OnAccess();
			return new AleaRolePermissionsEnumerator( m_Collection.Values.GetEnumerator());
		}
		#endregion	

		#region Methods
		/// <summary>
		/// Returns a AleaRolePermission object by key. the function returns an exception if the key does not exist.
		/// </summary>
		/// <param name="key">The string version of a Guid</param>
		[DispId(50000)]
		[Description("Returns a AleaRolePermission object by key. the function returns an exception if the key does not exist.")]
		public AleaRolePermission ItemByGuid( string key )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
                // A malformed or null key fails in the Guid constructor and is rethrown as a
                // COMTreeException.
                Object rVal = m_Collection[new Guid(key)];
				if( rVal == null )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
				else
					return (AleaRolePermission) rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		internal AleaRolePermission ItemByGuid( Guid key )
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				Object rVal = m_Collection[key];
				if( rVal == null )
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
				else
					return (AleaRolePermission) rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		/// <summary>
		/// Returns a AleaRolePermission object by numeric index. The function returns null if no AleaRolePermission object with the given index was found.
		/// </summary>
		/// <param name="Index"></param>
		[DispId(50001)]
		[Description("Returns a AleaRolePermission object by numeric index. The function returns null if no AleaRolePermission object with the given index was found.")]
		public AleaRolePermission Item( int Index )
		{
			try
			{
				// Zero-based position in enumeration order. Out-of-range values return null, and
				// every call walks from the first member.
				int i = -1;
				AleaRolePermission rObj = null;
				AleaRolePermissionsEnumerator sTEnum = GetStrongEnumerator();
				while( sTEnum.MoveNext() )
				{
					i++;
					rObj = sTEnum.Current;
					if( i == Index)
					{
						return rObj;
					}
				}
				return null;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}

		/// <summary>
		/// Returns the deleted AleaRolePermissions which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		/// <returns>null or AleaRolePermissions</returns>
		[DispId(50005)]
		[Description("Returns the deleted AleaRolePermissions which were moved to the trashcan. A checkin empties the trashcan.")]
		public AleaRolePermissions Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				AleaRolePermissions trash = new AleaRolePermissions( null, true);
				trash.m_isTrash = true;
				trash.SetRoot(this.Root);
				foreach( DictionaryEntry kvp in m_trashcan )
				{
					AleaRolePermission obj = (AleaRolePermission) kvp.Value;
					if( obj != null )
					{
						trash.m_Collection.Add( obj.Identification(), obj );
					}
				}
				if( trash.Count == 0 )
				{
					try
					{
						// Loaded only when the cached trashcan is empty. Loaded members are cached
						// back into m_trashcan, and a load failure is logged and yields null.
						trash.Refresh(true);
						foreach (DataObjectBase member in trash)
						{
							m_trashcan[member.Identification()] = member;
						}
					}
					catch( Exception ex )
					{
						Log.LOG.WriteError( ex );
					}
				}

				if( trash.Count == 0 )
					return null;
				else
					return trash;
			}
			catch( Exception ex )
			{
				throw new COMTreeException(ex);
			}
		}
		#endregion

		#region Properties
		#endregion

		#region Internal Overrides
		/// <summary>
		///  The runtime classname
		/// </summary>
		/// <returns></returns>
		[ComVisible(false)]
		public override string ObjectType()
		{
			// This string, not the class name, is what read-only and missing-member exceptions
			// from this collection report.
			return "ProjectOrModelRolePermission";
		}
		/// <summary>
		/// The module identification column name
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// if this is an SSO collection
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return false;
		}
		/// <summary>
		/// multiple parent types supported
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}
		/// <summary>
		/// Servercheckout is not disabled for this item. Checkout / Checkin are necessary
		/// </summary>
		/// <returns></returns>
		internal override bool CheckoutEnabled()
		{
			// Members must be checked out before changes; CreateMember then keeps a checked-out
			// member's in-memory state.
			return true;
		}

		/// <summary>
		/// Create a new AleaRolePermission
		/// </summary>
		/// <param name="dr"></param>
		/// <returns></returns>
		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			// The ID column must hold a Guid string; anything else throws before a member is
			// created.
			Guid tmpGuid = new Guid(dr[IdentificationColumn()].ToString() );
			AleaRolePermission tmpObj = Root.Factory.CreateAleaRolePermission( tmpGuid,this, IsReadOnly );
			if( tmpObj != null)
			{
				// A valid member that is checked out keeps its in-memory state; only invalid or
				// not checked-out members are reloaded from the row.
				if( !tmpObj.IsValid || !tmpObj.IsCheckedout )
					tmpObj.Refresh( dr );
			}
			try
			{
				// The status is read from StampStatus as an integer cast to the enum. Any failure
				// in this block is swallowed and the member is returned uninitialised.
				AlnoLix.ServerAPI.Database.EObjectStatus objStatus = (AlnoLix.ServerAPI.Database.EObjectStatus) Convert.ToInt32( dr["StampStatus"] );
				tmpObj.InitStatus(objStatus, false);
				tmpObj.PostInitialize();
			}
			catch(Exception)
			{}
            return tmpObj;
		}
		#endregion

		#region External Methods
		/// <summary>
		/// Create a new AleaRolePermission object and add it to the collection
		/// </summary>
		[DispId(50010)]
		[Description("Create a new AleaRolePermission object and add it to the collection")]
		public AleaRolePermission Add()
		{
			try
			{
				OnAccess();
				AleaRolePermission rVal = null;
				if( !this.IsReadOnly )
				{
					Guid guid = Guid.NewGuid();
					AleaRolePermission tmpObj = Root.Factory.CreateAleaRolePermission( guid, this, IsReadOnly );
					if( tmpObj != null)
					{
						tmpObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
						// The role is linked only when the parent's exact runtime type is
						// AleaRole. It is assigned before PostInitialize and
						// AddMemberToCollection, so both see it.
						if( m_Parent.GetType() == typeof( AleaRole ) )
						{
							tmpObj.AleaRole = (AleaRole) m_Parent;
						}
						tmpObj.PostInitialize();
						AddMemberToCollection( tmpObj );
						rVal = tmpObj;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				return rVal;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		#endregion

		#region Internals
		/// <summary>
		/// A wrapper object for the inner enumerator of this collection
		/// </summary>
		internal class AleaRolePermissionsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			/// <summary>
			/// create the AleaRolePermissionsEnumerator
			/// </summary>
            /// <param name="baseEnum"></param>
            public AleaRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
			}

			/// <summary>
			/// test if move to nex member and inc the pointer
			/// </summary>
			/// <returns>true: another member is available</returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// retrieve the current strong AleaRolePermission Object from this enumeration sequence
			/// </summary>
			public AleaRolePermission Current	
			{
				get
				{
                    object tmp = baseEnumerator.Current;
					return (AleaRolePermission) tmp;
				}
			}
			/// <summary>
			/// resets the enumerator object
			/// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
		}
		#endregion
	}
	
	#endregion
}
namespace  FendeZo 
{
	/// <summary>
	/// The SsoProviderInfo collection object
	/// </summary>
	[ComVisible(true)]
	[Guid("B90FDDB4-82BD-4f95-A935-8CA2F3805000")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description( "The SsoProviderInfo collection object" )]
	public sealed class SsoProviderInfos: DictionaryBase
	{
		private IDictionary m_diction;

		internal SsoProviderInfos()
		{
			// DictionaryBase implements IDictionary.Add explicitly, so the instance is held
			// through the interface to reach it.
			m_diction = this;
		}

		internal void Add( SsoProviderInfo Obj )
		{
			// Keyed by ProviderType, so there is at most one entry per provider type. Adding a
			// second info with the same type throws ArgumentException, and a null ProviderType
			// throws ArgumentNullException.
			m_diction.Add( Obj.ProviderType, Obj);	
		}
		#region Item
		/// <summary>
		/// Returns a SsoProviderInfo by numeric Version. Returns null if no User with the given index was found.
		/// </summary>
		/// <param name="Index"></param>
		[DispId(50001)]
		[Description("Returns a SsoProviderInfo by numeric Version. Returns null if no User with the given index was found.")]
		public SsoProviderInfo Item( int Index )
		{
			try
			{
				// Positions are zero-based and follow the inner Hashtable's enumeration order,
				// which is not insertion order. A negative or too-large index returns null.
				int i = -1;
				SsoProviderInfo rObj = null;
				SsoProviderInfosEnumerator sTEnum = GetStrongEnumerator();
				while( sTEnum.MoveNext() )
				{
					i++;
					rObj = sTEnum.Current;
					if( i == Index)
					{
						return rObj;
					}
				}
				return null;
			}
			catch( Exception ex )
			{
				throw new COMTreeException( ex );
			}
		}
		#endregion

		#region GetStrongEnumerator
		internal SsoProviderInfosEnumerator GetStrongEnumerator()
		{
			// This enumerates the DictionaryBase contents directly, with no timestamp check or
			// access hook.
			return new SsoProviderInfosEnumerator( m_diction.Values.GetEnumerator() );
		}

		#endregion

		#region Internals

		/// <summary>
		///	A wrapper object used to wrap the inner .net enumerator	and uses a stronger typed Current property than the .net framework coll.object
		/// </summary>
		internal class SsoProviderInfosEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			/// <summary>
			/// create the SsoProviderInfoEnumerator
			/// </summary>
            /// <param name="baseEnum"></param>
            public SsoProviderInfosEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
			}

			/// <summary>
			/// test if move to nex member and inc the pointer
			/// </summary>
			/// <returns>true: another member is available</returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// retrieve the current strong SsoProviderInfo Object from this enumeration sequence
			/// </summary>
			public SsoProviderInfo Current	
			{
				get
				{
                    object tmp = baseEnumerator.Current;
					return (SsoProviderInfo) tmp;
				}
			}
			/// <summary>
			/// resets the enumerator object
			/// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
	
		}
		#endregion
	}
}
