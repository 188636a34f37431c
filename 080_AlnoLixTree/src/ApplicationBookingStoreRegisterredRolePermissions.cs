using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
   /// <summary>
   /// Represents a strong typed collection of ApplicationBookingStoreRegisterredRolePermission objects.
   /// </summary>
   public class ApplicationBookingStoreRegisterredRolePermissions : DataCollectionBase
   {
      #region Constructors

      /// <summary>
      /// Initializes a new instance of the <c>ApplicationBookingStoreRegisterredRolePermissions</c> class.
      /// </summary>
      /// <param name="Parent">A parent reference to the DataObject object that is the parent of this object.</param>
      /// <param name="ReadOnly">A boolean flag that defines whether the collection is Read-Only or not.</param>
      /// <remarks>
      /// Use this constructor to define if the collection will be Read-Only or not.
      /// </remarks>
      protected internal ApplicationBookingStoreRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
         : base(Parent, ReadOnly)
      {
      }
      #endregion

      #region Properties

      /// <summary>
      /// Gets a strong typed ApplicationBookingStoreRegisterredRolePermission.
      /// </summary>
      public ApplicationBookingStoreRegisterredRolePermission this[System.Guid key]
      {
         // Every read first runs CheckTimeStamp and OnAccess, so a key lookup sees the collection
         // in the same state as enumeration does.
         get
         {
            this.CheckTimeStamp();
            this.OnAccess();

            // Return the object if it is in the collection.
            Object obj = this.m_diction[key];
            // A missing key gives null unless the root has IndexerThrowsException set; callers
            // must handle both outcomes depending on that flag.
            if (obj == null && this.Root().IndexerThrowsException)
               throw new
                  MemberDoesNotExistOrIsNotAccessibleException(
                     this.ObjectType(), key);

            return (ApplicationBookingStoreRegisterredRolePermission)obj;
         }
      }

      /// <summary>
      /// Gets a strong typed ApplicationBookingStoreRegisterredRolePermission.
      /// </summary>
      public ApplicationBookingStoreRegisterredRolePermission this[int Index]
      {
         // Index is zero based. Any index out of range, negative or too large, gives null rather
         // than an exception.
         get
         {
            int i = -1;
            ApplicationBookingStoreRegisterredRolePermission obj = null;

            // With no order list the position is whatever the base enumerator yields, so the cost
            // is linear in Index and the order is not guaranteed to stay the same between calls.
            if (this.m_orderlist == null)
            {
               ApplicationBookingStoreRegisterredRolePermissionsEnumerator enu =
                  this.GetEnumerator();

               while (enu.MoveNext())
               {
                  i = i + 1;
                  obj = enu.Current;

                  if (i == Index)
                  {
                     return obj;
                  }
               }
            }
            else
            {
               // Members added since the order list was built are appended at the end, in
               // dictionary order. For example, with 3 ordered entries and 2 new members, the new
               // ones get positions 3 and 4.
               if (Index >= this.m_orderlist.Count)
               {
                  foreach (DictionaryEntry entry in this.m_diction)
                  {
                     DataObjectBase obj_new = (DataObjectBase)entry.Value;
                     Guid id_new = obj_new.Identification();
                     // The ContainsValue check keeps an identification from being listed twice
                     // when the list is extended more than once.
                     if (!this.m_orderlist.ContainsValue(id_new))
                        this.m_orderlist.Add(this.m_orderlist.Count, obj_new.Identification());
                  }
               }

               if (Index < this.m_orderlist.Count)
               {
                  Guid id = this.m_orderlist[Index];
                  // The lookup goes back through the key indexer, so a listed id that is no longer
                  // in the dictionary gives null or throws, following IndexerThrowsException.
                  return this[id];
               }
            }

            return null;
         }
      }
      #endregion

      #region Functions

      #region GetEnumerator()
      /// <summary>
      /// Gets a strong typed enumerator used in <c>for each</c> loops.
      /// </summary>
      /// <returns>Returns a strong typed enumerator.</returns>
      public new ApplicationBookingStoreRegisterredRolePermissionsEnumerator GetEnumerator()
      {
         this.CheckTimeStamp();
         this.OnAccess();

         return new
            ApplicationBookingStoreRegisterredRolePermissionsEnumerator(
               base.GetEnumerator());
      }
      #endregion

      #region RummageTrashcan()
      /// <summary>
      /// Retrieves the trashcan of the each object in the collection.
      /// </summary>
      /// <returns>Returns an ApplicationBookingStoreRegisterredRolePermissions object with all the trashcaned objects.</returns>
      /// <remarks>
      /// This function initialize a new ApplicationBookingStoreRegisterredRolePermissions collection if it contains trashcaned
      /// objects.
      /// </remarks>
      public ApplicationBookingStoreRegisterredRolePermissions RummageTrashcan()
      {
         // Returns a new read-only collection that holds the discarded members. The source
         // collection itself is left unchanged, apart from its trashcan being filled in.
         CheckTimeStamp();
         OnAccess();

         ApplicationBookingStoreRegisterredRolePermissions objs = new ApplicationBookingStoreRegisterredRolePermissions(null, true);
         // m_isTrash and the copied where clause must be set before the Refresh below, so that the
         // reload uses the same filter against the trash.
         objs.m_isTrash = true;
         objs.Root(Root());
         objs.m_WhereClause = m_WhereClause;

         foreach (object e in this.m_trashcan)
         {
            ApplicationBookingStoreRegisterredRolePermission item = (ApplicationBookingStoreRegisterredRolePermission)((DictionaryEntry)e).Value;
            if (item != null)
            {
               objs.m_diction.Add(item.Identification(), item);
            }
         }
         // If nothing is held in memory, the trash is loaded once from the store and cached into
         // this collection's trashcan, so later calls find it without reloading.
         if (objs.Count == 0)
         {
            try
            {
               objs.Refresh(true);
               foreach (DataObjectBase obj in objs)
                  this.m_trashcan[obj.Identification()] = obj;
            }
            catch (Exception ex)
            {
               // A failed reload is only logged. The method then returns null, exactly as when the
               // trash is empty.
               LOG.WriteError(ex);
            }
         }

         // Callers get null, not an empty collection, when there is nothing in the trash.
         if (objs.Count == 0)
            return null;
         return objs;
      }
      #endregion
      #endregion

      #region Overrides

      public override string ObjectType()
      {
         return ApplicationBookingStoreRegisterredRolePermission.OBJECT_TYPE;
      }

      internal override string IdentificationColumn()
      {
         return ApplicationBookingStoreRegisterredRolePermission.MEMBER_ID;
      }

      internal override bool IsSsoMember()
      {
         return ApplicationBookingStoreRegisterredRolePermission.OBJECTGROUP_SSO;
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

      #region CreateMember
      /// <summary>
      /// Creates an instance of a specific DataObject from the content of a DataRow.
      /// </summary>
      /// <param name="dr">The DataRow which contains data that overrides the current DataObject members.</param>
      /// <returns>Returns the instantiated DataObject.</returns>
      protected internal override DataObjectBase CreateMember(DataRow dr)
      {
         // The identification column must hold a GUID string; any other value makes the Guid
         // constructor throw.
         Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
         ApplicationBookingStoreRegisterredRolePermission obj = this.Root().Factory.CreateApplicationBookingStoreRegisterredRolePermission(id, this, this.IsReadOnly);
         if (obj != null)
         {
            // Avoid refreshing members if object is already valid.
            if (obj.IsValid || obj.IsCheckedout)
            {
            }
            else
               obj.Refresh(dr);
         }
         // Rows without a readable StampStatus are still returned, just without status and post
         // initialization. Any exception in this block is swallowed.
         try
         {
            ServerAPI.Database.EObjectStatus status = (ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
            obj.InitStatus(status, false);

            obj.PostInitialize();
         }
         catch (Exception)
         {

         }
         return obj;
      }
      #endregion

      #region Add()
      /// <summary>
      /// Creates a new object of type ApplicationBookingStoreRegisterredRolePermission.
      /// </summary>
      /// <returns>Returns the new created ApplicationBookingStoreRegisterredRolePermission.</returns>
      /// <remarks>
      /// This methods is the original Add method.
      /// It will be the only Add method callable when user must write code.
      /// </remarks>
      public ApplicationBookingStoreRegisterredRolePermission Add()
      {
         // A fresh GUID becomes the new member's identification.
         return this.Add(System.Guid.NewGuid());
      }

      /// <summary>
      /// Creates a new object of type ApplicationBookingStoreRegisterredRolePermission.
      /// </summary>
      /// <returns>Returns the new created ApplicationBookingStoreRegisterredRolePermission.</returns>
      /// <remarks>
      /// This methods is the original Add method.
      /// It will be the only Add method callable when user must write code.
      /// </remarks>
      public ApplicationBookingStoreRegisterredRolePermission Add(Guid id)
      {
         this.OnAccess();

         ApplicationBookingStoreRegisterredRolePermission obj = null;
         // Adding to a read-only collection throws CollectionIsReadOnlyException and creates
         // nothing.
         if (this.IsReadOnly == false)
         {
            obj = this.Root().Factory.CreateApplicationBookingStoreRegisterredRolePermission(id, this, this.IsReadOnly);
            if (obj != null)
            {
               // The new member is marked New before its parent link is set, so that a later
               // update inserts it rather than changing an existing row.
               obj.InitStatus(EObjectStatus.New, true);

               // Initialize the parent member
               if (this.m_Parent is ApplicationBookingStoreRolePermission)
                  obj.ApplicationBookingStoreRolePermission = (ApplicationBookingStoreRolePermission)this.m_Parent;

               // Post initialize
               obj.PostInitialize();

               // The member is added to the collection only after PostInitialize has run, so the
               // collection never holds a half-initialized entry.
               this.AddMemberToCollection(obj);
            }
         }
         else
            throw new CollectionIsReadOnlyException(this.ObjectType());
         return obj;
      }
      #endregion

      #region ApplicationBookingStoreRegisterredRolePermissionsEnumerator
      /// <summary>
      /// Represents the strong nested enumerator class for the ApplicationBookingStoreRegisterredRolePermissions object.
      /// </summary>
      /// <remarks>
      /// This strong typed enumerator allows for-each looping through the collection.
      /// </remarks>
      public class ApplicationBookingStoreRegisterredRolePermissionsEnumerator
      {
         private System.Collections.IEnumerator baseEnumerator;

         /// <summary>
         /// Public constructor.
         /// </summary>
         public ApplicationBookingStoreRegisterredRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum)
         {
            this.baseEnumerator = baseEnum;
         }

         public bool MoveNext()
         {
            return this.baseEnumerator.MoveNext();
         }

         public ApplicationBookingStoreRegisterredRolePermission Current
         {
            get
            {
               Object obj = this.baseEnumerator.Current;
               // The base enumerator yields dictionary entries; Current unwraps the value and
               // casts it to the member type.
               return (ApplicationBookingStoreRegisterredRolePermission)((DictionaryEntry)obj).Value;
            }
         }
         public void Reset()
         {
            this.baseEnumerator.Reset();
         }
      }
      #endregion
   }
}
