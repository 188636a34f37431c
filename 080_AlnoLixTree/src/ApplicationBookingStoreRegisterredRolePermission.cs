/*
 * Stores one link between a role permission and a registered application under its own Guid. The
 * MEMBER_* column names are shared by DataMembers, RefreshMember (row into fields) and
 * UpdateMember (fields into a row array), so editing a constant changes all three. The two link
 * fields hold only Guids. The object-typed properties resolve them through the root's Cache,
 * falling back to a one-row collection built by the root's Factory. Their setters check CanChange
 * and that the value shares this object's root before storing its identification and calling
 * SetChanged. Lazy loading is switched off, and RefreshCollections does nothing.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
   /// <summary>
   /// This object represents the properties and methods of a ApplicationBookingStoreRegisterredRolePermission.
   /// </summary>
   public class ApplicationBookingStoreRegisterredRolePermission : DataObjectBase
   {
      #region Constants
      internal const String CLASSNAME = "ApplicationBookingStoreRegisterredRolePermission";
      /// <summary>
      /// The type name returned by ObjectType, the static ObjectName, and the ObjectType of the
      /// matching collection class.
      /// </summary>
      internal const string OBJECT_TYPE = "RegisterredModelRolePermission";
      /// <summary>
      /// Returned by IsSsoMember here and in the collection class.
      /// </summary>
      internal const bool OBJECTGROUP_SSO = false;

      /// <summary>
      /// Column names used by DataMembers, RefreshMember, UpdateMember and the Property_*
      /// accessors. MEMBER_ID is also the identification column.
      /// </summary>
      internal const String MEMBER_ID = "ID";
      internal const String MEMBER_IDROLEPERM = "IDRolePerm";
      internal const String MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";
      #endregion

      #region Variables

      private System.Guid m_ID;
      private System.Guid m_IDRolePerm;
      private System.Guid m_IDRegisterredApplication;
      #endregion

      #region Properties

      /// <summary>
      /// Static, so the column names can be read without an instance.
      /// </summary>
      static public string Property_ID
      {
         get { return MEMBER_ID; }
      }

      static public string Property_IDRolePerm
      {
         get { return MEMBER_IDROLEPERM; }
      }

      static public string Property_IDRegisterredApplication
      {
         get { return MEMBER_IDREGISTERREDAPPLICATION; }
      }
      #endregion

      #region DataMembers()
      /// <summary>
      /// Builds a new StringCollection on each call, listing the three columns in field order.
      /// </summary>
      internal override StringCollection DataMembers()
      {
         StringCollection strColl = new StringCollection();
         strColl.Add(ApplicationBookingStoreRegisterredRolePermission.MEMBER_ID);
         strColl.Add(ApplicationBookingStoreRegisterredRolePermission.MEMBER_IDROLEPERM);
         strColl.Add(ApplicationBookingStoreRegisterredRolePermission.MEMBER_IDREGISTERREDAPPLICATION);
         return strColl;
      }
      #endregion

      #region Constructor
      /// <summary>
      /// Parent is the owning collection, and ReadOnly is passed to DataObjectBase unchanged.
      /// </summary>
      protected internal ApplicationBookingStoreRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
         : base(Parent, ReadOnly)
      {
      }
      #endregion

      #region Overrides

      /// <summary>
      /// The object's identity is m_ID. The internal overload below assigns it, and
      /// IdentificationColumn names the column it comes from.
      /// </summary>
      public override Guid Identification()
      {
         return m_ID;
      }

      internal override void Identification(Guid ID)
      {
         m_ID = ID;
      }

      internal override string IdentificationColumn()
      {
         return MEMBER_ID;
      }

      internal override bool IsSsoMember()
      {
         return OBJECTGROUP_SSO;
      }

      /// <summary>
      /// Returns true, matching the collection class's MultipleParentType.
      /// </summary>
      internal override bool MultipleParentType()
      {
         return true;
      }

      /// <summary>
      /// No display name is kept for this type, so string.Empty is returned.
      /// </summary>
      public override string IdentificationName()
      {
         return string.Empty;
      }

      public override string ObjectType()
      {
         return OBJECT_TYPE;
      }

      public static string ObjectName()
      {
         return OBJECT_TYPE;
      }

      protected override void RefreshCollections()
      {
      }

      /// <summary>
      /// Returns false, since the object carries no name to make unique.
      /// </summary>
      protected override bool MakeNameUnique()
      {
         return false;
      }

      /// <summary>
      /// base.Clear runs first, then both link IDs go back to Guid.Empty. m_ID is left as it is, so
      /// the object keeps its identity while both object-typed getters throw
      /// EmptyMemberPropertyException until new links are set.
      /// </summary>
      protected internal override void Clear()
      {
         base.Clear();
         this.m_IDRolePerm = Guid.Empty;
         this.m_IDRegisterredApplication = Guid.Empty;
      }

      /// <summary>
      /// Lazy loading is off, and the LoadLazy and FreeUnchangedLazyProperties overrides below do
      /// no work.
      /// </summary>
      internal override bool SupportLazyLoading()
      {
         return false;
      }
      #endregion

      #region Internal Update ()
      /// <summary>
      /// Each cell is turned into text before DWConvertion.ToGuid, so a Guid cell and a cell
      /// holding the same Guid as text reach ToGuid as the same string.
      /// </summary>
      internal override void RefreshMember(DataRow dr)
      {
         this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
         this.m_IDRolePerm = DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString());
         this.m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
      }

      /// <summary>
      /// Writes each field into arr at the index dt reports for its column. If dt lacks one of the
      /// columns, IndexOf returns -1 and the write throws IndexOutOfRangeException.
      /// </summary>
      protected override void UpdateMember(DataTable dt, ref object[] arr)
      {
         arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
         arr[dt.Columns.IndexOf(MEMBER_IDROLEPERM)] = this.m_IDRolePerm;
         arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)] = this.m_IDRegisterredApplication;
      }

      protected override void UpdateMemberFinished()
      {
      }
      #endregion

      #region Support functions
      #region LoadLazy
      protected override void LoadLazy(DataRow dr, bool refresh)
      {
         if (this.IsValid == true)
         {
         }
      }
      #endregion

      #region FreeUnchangedLazyProperties
      protected override void FreeUnchangedLazyProperties(bool recursive)
      {
      }
      #endregion

      #region UpdateWithChildCollections
      /// <summary>
      /// Calls Update only when the object is valid and is either checked out or new; otherwise it
      /// returns true without writing. Update's result, including false, is passed back.
      /// </summary>
      internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
      {
         bool bRet = true;
         if (this.IsValid == true)
         {
            if ((this.IsCheckedout == true) || (this.IsNew == true))
            {
               bRet = this.Update(throwException);
               if (bRet == false) return false;
            }
         }
         return bRet;
      }
      #endregion
      #endregion

      #region Parent Collections

      #region Property: Parent
      /// <summary>
      /// Returns the parent collection of type ApplicationBookingStoreRegisterredRolePermissions for this ApplicationBookingStoreRegisterredRolePermission.
      /// </summary>
      public ApplicationBookingStoreRegisterredRolePermissions Parent
      {
         get
         {
            // OnAccess runs before m_Parent is read. The cast expects the parent to be this type's
            // collection class.
            this.OnAccess();
            return (ApplicationBookingStoreRegisterredRolePermissions)this.m_Parent;
         }
      }
      #endregion
      #endregion

      #region Child Collections

      #region Property: History
      /// <summary>
      /// Gets a collection of ApplicationBookingStoreRegisterredRolePermissionHistories object(s) that associated to the current ApplicationBookingStoreRegisterredRolePermission.
      /// </summary>
      public ApplicationBookingStoreRegisterredRolePermissionHistories History
      {
         get
         {
            // Each access asks the root's Factory for a history collection for this object.
            // Nothing is stored in this class.
            return this.Root().Factory.CreateApplicationBookingStoreRegisterredRolePermissionHistories(this.Root(), this);
         }
      }
      #endregion
      #endregion

      #region Member Properties

      #region Property: ID [readonly]
      /// <summary>
      /// Gets the m_ID value.
      /// </summary>
      /// <value>The m_ID value is of type Guid.</value>
      public System.Guid ID
      {
         get
         {
            // Read straight from the field with no OnAccess call, unlike Parent.
            return this.m_ID;
         }
      }
      #endregion

      #region Property: ApplicationBookingStoreRolePermissionID
      public System.Guid ApplicationBookingStoreRolePermissionID
      {
         get
         {
            return this.m_IDRolePerm;
         }
         // Assigns the raw Guid only. There is no CanChange check, no root check and no
         // SetChanged, unlike the object-typed setter below.
         internal set
         {
            this.m_IDRolePerm = value;
         }
      }
      #endregion

      #region Property: ApplicationBookingStoreRolePermission
      /// <summary>
      /// Gets/Sets the m_IDRolePerm value.
      /// </summary>
      /// <value>The m_IDRolePerm value is of type ApplicationBookingStoreRolePermission.</value>
      /// <remarks>
      /// This property is mandatory for the ApplicationBookingStoreRegisterredRolePermission to be successfully updated.
      /// When set, the CheckOut method is invoked for ApplicationBookingStoreRegisterredRolePermission.
      /// </remarks>
      public ApplicationBookingStoreRolePermission ApplicationBookingStoreRolePermission
      {
         get
         {
            // An empty ID means no link is set, and the getter throws EmptyMemberPropertyException
            // instead of returning null.
            if (this.m_IDRolePerm != Guid.Empty)
            {
               // The root's Cache is tried first, and an entry under this ID is used only if it
               // has the expected type.
               AlnoLix.Tree.ITreeBase obj = this.Root().Cache.GetObject(this.m_IDRolePerm);
               if (obj is AlnoLix.Tree.ApplicationBookingStoreRolePermission)
                  return (ApplicationBookingStoreRolePermission)obj;
               // On a cache miss, a parentless collection with this object's read-only flag is
               // filtered to one row by WC_PREFIX plus ID='...' with the Guid in upper case. For
               // example, an ID written 1f2e... becomes '1F2E...'. The keyed indexer then picks
               // the object out.
               ApplicationBookingStoreRolePermissions objs = this.Root().Factory.CreateApplicationBookingStoreRolePermissions(null, this.IsReadOnly); objs.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDRolePerm.ToString().ToUpper() + "'");
               return objs[this.m_IDRolePerm];
            }
            else
               throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ApplicationBookingStoreRolePermission");
         }
         set
         {
            if (this.Root().AllowSetterToRefreshMember)
            {
               // Checking out the object.
               this.OnAccess();
            }
            // If CanChange(true) returns false, nothing is stored and SetChanged is not called.
            if (this.CanChange(true))
            {
               if (value != null)
               {
                  // Links across roots are refused. The value must return the same Root instance,
                  // otherwise InconsistentMemberPropertyException is thrown with both roots' CosID
                  // values.
                  if (this.Root() == value.Root())
                  {
                     this.m_IDRolePerm = value.Identification();
                  }
                  else
                     throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
               }
               else
                  throw new DWCoreEmptyArgumentException("ApplicationBookingStoreRolePermission");

               // Reached only after a successful assignment, because both failure branches throw.
               this.SetChanged();
            }
         }
      }
      #endregion

      #region Property: RegisterredApplicationID
      public System.Guid RegisterredApplicationID
      {
         get
         {
            return this.m_IDRegisterredApplication;
         }
         internal set
         {
            // Like ApplicationBookingStoreRolePermissionID, this stores the Guid with no change
            // tracking.
            this.m_IDRegisterredApplication = value;
         }
      }
      #endregion

      #region Property: RegisterredApplication
      /// <summary>
      /// Gets/Sets the m_IDRegisterredApplication value.
      /// </summary>
      /// <value>The m_IDRegisterredApplication value is of type RegisterredApplication.</value>
      /// <remarks>
      /// This property is mandatory for the ApplicationBookingStoreRegisterredRolePermission to be successfully updated.
      /// When set, the CheckOut method is invoked for ApplicationBookingStoreRegisterredRolePermission.
      /// </remarks>
      public RegisterredApplication RegisterredApplication
      {
         get
         {
            // Resolves in the same order as ApplicationBookingStoreRolePermission: an empty ID
            // throws, then the Cache is tried, then a one-row RegisterredApplications collection
            // is built from the Factory.
            if (this.m_IDRegisterredApplication != Guid.Empty)
            {
               AlnoLix.Tree.ITreeBase obj = this.Root().Cache.GetObject(this.m_IDRegisterredApplication);
               if (obj is AlnoLix.Tree.RegisterredApplication)
                  return (RegisterredApplication)obj;
               // The filter text is built the same way, with WC_PREFIX followed by ID='...' and
               // the Guid in upper case.
               RegisterredApplications objs = this.Root().Factory.CreateRegisterredApplications(null, this.IsReadOnly); objs.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDRegisterredApplication.ToString().ToUpper() + "'");
               return objs[this.m_IDRegisterredApplication];
            }
            else
               throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "RegisterredApplication");
         }
         set
         {
            if (this.Root().AllowSetterToRefreshMember)
            {
               // Checking out the object.
               this.OnAccess();
            }
            // Same checks as the role permission setter. A null value throws
            // DWCoreEmptyArgumentException naming RegisterredApplication.
            if (this.CanChange(true))
            {
               if (value != null)
               {
                  if (this.Root() == value.Root())
                  {
                     this.m_IDRegisterredApplication = value.Identification();
                  }
                  else
                     throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
               }
               else
                  throw new DWCoreEmptyArgumentException("RegisterredApplication");

               // Marks the object changed only after the new ID has been stored.
               this.SetChanged();
            }
         }
      }
      #endregion
      #endregion
   }
}
