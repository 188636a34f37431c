/*
 * Represents one link between a role and an authorization object, stored as a row of three Guid
 * columns. The MEMBER_ constants serve both as column names for RefreshMember and UpdateMember and
 * as the property names published by the Property_ getters. The role and the authorization object
 * are kept only as identifications. Their navigation getters resolve them on each read, first from
 * the root's cache and then by a database query. Their setters store the identification of the
 * given object after checking that it shares this root. Lazy loading is switched off, and there
 * are no child collections to refresh.
 */
using System;
using System.Collections.Specialized;
using System.Data;

namespace AlnoLix.Tree
{
	//
	//Basic Knowledge:  A  ApplicationBookingStoreRoleAuthoizationObject object is saved in a  ApplicationBookingStoreRoleAuthoizationObject table in the database.
	//Element description of ApplicationBookingStoreRoleAuthoizationObject
	//
	public class ApplicationBookingStoreRoleAuthorizationObject : DataObjectBase
    {
		//
		// string for internal information
		//
		internal const string CLASSNAME = "ApplicationBookingStoreRoleAuthorizationObject";
        /// <summary>
        /// ObjectType and ObjectName both report this value rather than CLASSNAME, so any code that
        /// keys on the object type sees this string.
        /// </summary>
        internal const string OBJECT_TYPE = "ModelRoleAuthorizationObject";
		internal const bool OBJECTGROUP_SSO = false;

		#region Property_StringConstants

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";

		#endregion //Property_StringConstants

		#region Propertyname Getter

		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}

		public static string Property_IDRole
		{
			get
			{
				return MEMBER_IDROLE;
			}
		}

		public static string Property_IDAuthorizationObject
		{
			get
			{
				return MEMBER_IDAUTHORIZATIONOBJECT;
			}
		}

		#endregion //Propertyname Getter
		#region Member declarations
		private System.Guid    m_ID;
		private System.Guid    m_IDRole;
		private System.Guid    m_IDAuthorizationObject;

        #region Non-Mapped Member Variables
        #endregion //Non-Mapped Member Variables
        #region DataMembers

		/// <summary>
		/// Lists the mapped columns. A new collection is built on every call, so a caller that
		/// changes it does not affect later calls.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection(){MEMBER_ID, MEMBER_IDROLE, MEMBER_IDAUTHORIZATIONOBJECT};
		}
		#endregion //DataMembers
		#endregion //Member declarations

		#region Konstruktor
		//
		// Konstruktor
		/// <summary>
		/// ApplicationBookingStoreRoleAuthoizationObject construktor
		/// </summary>
		protected internal ApplicationBookingStoreRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly) : base( Parent, ReadOnly)
		{
		}

		#endregion //Konstruktor
				#region Method Identification
		
		/// <summary>
		/// The identification is the ID column value. The internal overload overwrites it without
		/// calling SetChanged.
		/// </summary>
		public override System.Guid Identification()
		{
			return this.m_ID;
		}

		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}
		#endregion //Identification

		#region Method IdentificationColumn
		
		// Returns the unique Column of this Object
		/// <summary>
		/// Returns the unique Column of this Object
		/// </summary>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
				#endregion //IdentificationColumn

		#region Method IsSsoMember

		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}
		#endregion //IsSsoMember

		#region Method MultipleParentType

		// Gibt zurueck ob das Objekt verschiedene Eltern haben kann
		/// <summary>
		/// Gibt zurueck ob das Objekt verschiedene Eltern haben kann
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}
        #endregion //MultipleParentType

		#region Method IdentificationName
		
		public override string IdentificationName()
		{
			return string.Empty;
		}
        #endregion //IdentificationName

		#region Method ObjectType
		
		// Object type description
		/// <summary>
		/// Object type description
		/// </summary>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		/// Returns the object type
		/// </summary>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
        #endregion //ObjectType

        #region Method RefreshCollections

		/// <summary>
		/// method RefreshCollections
		/// </summary>
		protected override void RefreshCollections()
		{
		}
        #endregion //RefreshCollections

        #region Method MakeNameUnique
		
		/// <summary>
		/// Passt den Namen an, falls ein identischer Name schon vorhanden ist
		/// </summary>
		/// <returns>
		/// Veraendert (true), wenn eine Anpassung stattgefunden hat!
		/// </returns>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		#region Method Clear

		// Clear
		protected internal override void Clear()
		{
			// Resets both link identifications to Guid.Empty after the base clear, so both
			// navigation getters then throw EmptyMemberPropertyException. m_ID is not touched
			// here.
			base.Clear();
			m_IDRole = System.Guid.Empty;
			m_IDAuthorizationObject = System.Guid.Empty;
		}
		#endregion //Clear
		#endregion //MakeNameUnique

		#region Lazy Loading
		#region Method SupportLazyLoading

		internal override bool SupportLazyLoading()
		{
			return false;
		}
		#endregion //SupportLazyLoading
		#endregion //Lazy Loading
		#region Data Access Methods
		#region Method RefreshMember

		/// <summary>
		/// Each column is converted to a string before DWConvertion.ToGuid parses it, and a missing
		/// column makes the DataRow indexer throw.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
	    {
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			this.m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
			this.m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
		}
		#endregion //RefreshMember

		#region Method UpdateMember

		/// <summary>
		/// Writes the three fields into the row array at their column positions in dt. The table
		/// must contain all three columns, because DataColumnCollection.IndexOf returns -1 for an
		/// unknown name and the array write then fails.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = this.m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = this.m_IDAuthorizationObject;
		}
		#endregion //UpdateMember

		#region Method UpdateMemberFinished
		
		/// <summary> 
		/// method UpdateMemberFinished
		/// </summary>
		protected override void UpdateMemberFinished()
		{
		}
		#endregion //UpdateMemberFinished
		
		#region Method LoadLazy

		/// <summary>
		/// method LoadLazy
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		    if (!this.IsValid)
				return;
		}
		#endregion //LoadLazy

		#region Method FreeUnchangedLazyProperties

		/// <summary>
		/// method FreeUnchangedLazyProperties
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		#endregion //FreeUnchangedLazyProperties

		#region Method UpdateWithChildCollections

		/// <summary>
		/// method UpdateWithChildCollections
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Alle kinder Objekte
			if (this.IsValid) 
			{
                // Only a valid object that is checked out or new is written, and any other state
                // counts as success. This type has no child collections, so only the object itself
                // is updated, and a failed Update makes the method return false.
                if (this.IsCheckedout || this.IsNew) 
				{
					if (!this.Update(throwException)) 
						return false;
				}
			}
			
			return true;
		}
		#endregion //UpdateWithChildCollections
		#endregion //Data Access implement methods

		#region Defined Attribute Access Methods
		/// <summary>
		/// ID
		/// </summary>
		public System.Guid ID
		{
			get
			{

				return this.m_ID;
			}
		}

		/// <summary>
		/// Parent
		/// </summary>
		public ApplicationBookingStoreRoleAuthorizationObjects Parent
		{
			get
			{
                // Unlike the ID getter, Parent calls OnAccess before returning the owning
                // collection.
                this.OnAccess();
				return (ApplicationBookingStoreRoleAuthorizationObjects)this.m_Parent;
			}
		}

		/// <summary>
		/// History
		/// </summary>
		public ApplicationBookingStoreRoleAuthorizationObjectHistories History
		{
			get
			{
				// Each read asks the factory for a history collection again; the result is not
				// stored on this object.
				return this.Root().Factory.CreateApplicationBookingStoreRoleAuthorizationObjectHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// ApplicationBookingStoreRoleID
		/// </summary>
		public System.Guid ApplicationBookingStoreRoleID
		{
			get
			{
				return this.m_IDRole;
			}
			internal set
			{
				m_IDRole = value;
			}
		}

		/// <summary>
		/// ApplicationBookingStoreRole
		/// </summary>
		public AlnoLix.Tree.ApplicationBookingStoreRole ApplicationBookingStoreRole
		{
			get
			{
                // Resolution order is as follows. An empty identification throws
                // EmptyMemberPropertyException. Otherwise the root cache is tried, and a cached
                // object of another type falls through to the database lookup.
                if (m_IDRole != System.Guid.Empty) 
				{
					ITreeBase obj = this.Root().Cache.GetObject(this.m_IDRole);
					if ((obj != null) && (obj is AlnoLix.Tree.ApplicationBookingStoreRole))
					{
						return (AlnoLix.Tree.ApplicationBookingStoreRole)obj;
					} 
					else 
					{
                        // Aus Datenbank holen, wenn nicht im Cache vorhanden
                        AlnoLix.Tree.ApplicationBookingStoreRoles coll = this.Root().Factory.CreateApplicationBookingStoreRoles(null, this.IsReadOnly);
                        // The filter compares ID with the upper-case string form of the Guid. The
                        // result comes through the collection's Guid indexer, so a row that is not
                        // found gives null, or an exception when IndexerThrowsException is set.
                        coll.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + @"ID='" + this.m_IDRole.ToString().ToUpper() + @"'");
						return coll[m_IDRole];
					}
                } 
				else 
				{
					
                    // No object, yet!
                    throw new AlnoLix.Tree.EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ApplicationBookingStoreRole");
				}
			}
			set 
			{
			    // OnAccess runs only when the root allows setters to refresh the member. When
			    // CanChange returns false, the assignment is dropped.
			    if (this.Root().AllowSetterToRefreshMember)
                    this.OnAccess();
                if (this.CanChange(true)) 
                {
					if (value != null)
					{
						// A role from a different root is rejected with
						// InconsistentMemberPropertyException, which carries the CosID of both
						// roots.
						if (object.ReferenceEquals(this.Root(), value.Root()))
						{
							this.m_IDRole = value.Identification();
						} 
						else 
						{
							throw new AlnoLix.Tree.InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
                        // Null is rejected, so this setter cannot clear the link; only Clear
                        // resets it to Guid.Empty.
                        throw new AlnoLix.Tools.DWCoreEmptyArgumentException("ApplicationBookingStoreRole");
					}
					// SetChanged is reached only after a successful assignment, because both
					// failure paths throw first.
					SetChanged();
				}
			}
		}

		/// <summary>
		/// AuthorizationObjectID
		/// </summary>
		public System.Guid AuthorizationObjectID
		{
			get
			{
				return this.m_IDAuthorizationObject;
			}
			internal set
			{
				m_IDAuthorizationObject = value;
			}
		}

		/// <summary>
		/// AuthorizationObject
		/// </summary>
		public AlnoLix.Tree.AuthorizationObject AuthorizationObject
		{
			get
			{
                // Resolves the authorization object with the same cache-then-database steps as the
                // role getter, using an AuthorizationObjects collection for the query.
                if (m_IDAuthorizationObject != System.Guid.Empty) 
				{
					ITreeBase obj = this.Root().Cache.GetObject(this.m_IDAuthorizationObject);
					if ((obj != null) && (obj is AlnoLix.Tree.AuthorizationObject))
					{
						return (AlnoLix.Tree.AuthorizationObject)obj;
					} 
					else 
					{
                        // Aus Datenbank holen, wenn nicht im Cache vorhanden
                        AlnoLix.Tree.AuthorizationObjects coll = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
                        coll.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + @"ID='" + this.m_IDAuthorizationObject.ToString().ToUpper() + @"'");
						return coll[m_IDAuthorizationObject];
					}
                } 
				else 
				{
					
                    // No object, yet!
                    throw new AlnoLix.Tree.EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AuthorizationObject");
				}
			}
			set 
			{
			    // Follows the role setter's rules: OnAccess only if the root allows it, the
			    // CanChange gate, rejection of null and foreign-root values, and storage of just
			    // the identification.
			    if (this.Root().AllowSetterToRefreshMember)
                    this.OnAccess();
                if (this.CanChange(true)) 
                {
					if (value != null)
					{
						if (object.ReferenceEquals(this.Root(), value.Root()))
						{
							this.m_IDAuthorizationObject = value.Identification();
						} 
						else 
						{
							throw new AlnoLix.Tree.InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
                        throw new AlnoLix.Tools.DWCoreEmptyArgumentException("AuthorizationObject");
					}
					SetChanged();
				}
			}
		}
		#endregion //Defined Attribute Access Methods
	}
}
