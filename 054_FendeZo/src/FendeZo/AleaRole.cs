/*
 * Holds a role data object for a project or model, a collection of registered role permissions,
 * and the exception types these objects throw, all exposed to COM. AleaRole fills its fields from
 * a DataRow in RefreshMember and writes them back into an object array in UpdateMember. It creates
 * its permission and authorization-object collections lazily; RefreshCollections and
 * UpdateWithChildCollections then act only on the collections already created. The collection
 * stores members in m_Collection keyed by Guid and returns them through a typed enumerator
 * wrapper. Most public accessors catch every exception and rethrow it inside COMTreeException,
 * whose constructors derive an HResult from the inner exception and log unrecognised failures.
 */
namespace FendeZo {
    using AlnoLix.Tools;
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.InteropServices;

    // Role of a project or model
    [Description("Role for project or a model")]
    [Guid("89956c58-e1a6-4a3c-ba1f-810b90355ab4")]
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class AleaRole : DataObjectBase
    {
        /// <summary>
        /// Type string of the role; ObjectType and ObjectName return the same text as a literal, so
        /// a change here has to be made there too.
        /// </summary>
        internal const string OBJECT_TYPE = "ProjectOrModelRole";
        internal const bool OBJECTGROUP_SSO = false;
        /// <summary>
        /// Column names used to read the DataRow in RefreshMember and to find array slots in
        /// UpdateMember; they must match the table's column names exactly.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_CHILDORDER = "ChildOrder";
        /// <summary>
        /// Primary key; it stays Guid.Empty until RefreshMember or Identification(Guid) sets it,
        /// and while it is empty the child collection getters create nothing.
        /// </summary>
        private Guid m_ID;
        /// <summary>
        /// Key of the referenced project or model; Guid.Empty means no reference, and then the Alea
        /// getter throws EmptyMemberPropertyException.
        /// </summary>
        private Guid m_IDProjectOrModel;
        /// <summary>
        /// Starts as an empty string rather than null, and Clear restores that.
        /// </summary>
        private string m_Name = string.Empty;
        /// <summary>
        /// Null here stands for a database NULL: RefreshMember maps DBNull to null.
        /// </summary>
        private string m_Description;
        /// <summary>
        /// Nullable order value whose Null flag decides whether UpdateMember writes DBNull.Value or
        /// the number.
        /// </summary>
        private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);
        /// <summary>
        /// Created on first access by the AleaRolePermissions getter; null until then and again
        /// after Clear.
        /// </summary>
        private AleaRolePermissions m_RolePermissions;
        /// <summary>
        /// Created on first access by the AleaRoleAuthorizationObjects getter; null until then and
        /// again after Clear.
        /// </summary>
        private AleaRoleAuthorizationObjects m_RoleAuthorizationObjects;

        protected internal AleaRole(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Returns the raw key without calling OnAccess, unlike IdentificationName and the property
        /// getters.
        /// </summary>
        [ComVisible(false)]
        public override Guid Identification()
        {
            return this.m_ID;
        }

        internal override void Identification(Guid ID)
        {
            this.m_ID = ID;
        }

        /// <summary>
        /// Must stay equal to MEMBER_ID, since both name the key column.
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

        [ComVisible(false)]
        public override string IdentificationName()
        {
            this.OnAccess();
            return this.m_Name;
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return "ProjectOrModelRole";
        }

        [ComVisible(false)]
        public static string ObjectName()
        {
            return "ProjectOrModelRole";
        }

        // Triggers the reimport of collection members next time they are accessed.
        protected override void RefreshCollections()
        {
            // Compares the string form of m_ID with that of Guid.Empty; a role without a key never
            // had collections created, so there is nothing to refresh.
            if (this.ID == Guid.Empty.ToString())
            {
                return;
            }

            // Only collections that already exist are forced to refresh; the others load from
            // scratch when their getter is first called.
            if (this.m_RolePermissions != null)
            {
                this.m_RolePermissions.ForceRefresh();
            }

            if (this.m_RoleAuthorizationObjects != null)
            {
                this.m_RoleAuthorizationObjects.ForceRefresh();
            }
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        // Resets all members.
        protected internal override void Clear()
        {
            // Base state is reset first. m_ID is not touched here, so the object keeps its key
            // through a reset.
            base.Clear();
            this.m_IDProjectOrModel = Guid.Empty;
            this.m_Name = string.Empty;
            this.m_Description = null;
            this.m_ChildOrder.SetNull();

            // Dropping the collections instead of refreshing them makes the next getter call build
            // new ones filtered by the current key.
            this.m_RolePermissions = null;
            this.m_RoleAuthorizationObjects = null;
        }

        internal override void RefreshMember(DataRow dr)
        {
            // Both Guid columns are read through ToString and DWConvertion.ToGuid, so the cell
            // only needs a string form that this converter accepts.
            this.m_ID = DWConvertion.ToGuid(dr[AleaRole.MEMBER_ID].ToString());
            this.m_IDProjectOrModel = DWConvertion.ToGuid(dr[AleaRole.MEMBER_IDPROJECTORMODEL].ToString());
            // Name is cast with no DBNull check, so the row must hold a non-null string here; a
            // NULL would raise InvalidCastException, unlike Description and ChildOrder, which
            // accept NULL.
            this.m_Name = ((string)dr[AleaRole.MEMBER_NAME]);
            if (!(dr[AleaRole.MEMBER_DESCRIPTION] is DBNull))
            {
                this.m_Description = ((string)dr[AleaRole.MEMBER_DESCRIPTION]);
            }
            else
            {
                this.m_Description = null;
            }

            if (!(dr[AleaRole.MEMBER_CHILDORDER] is DBNull))
            {
                this.m_ChildOrder.Value = Convert.ToDouble(dr[AleaRole.MEMBER_CHILDORDER]);
            }
            else
            {
                this.m_ChildOrder.SetNull();
            }
        }

        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Lazy properties are loaded before the array is filled whenever LazyLoaded reports
            // they are not.
            if (!this.LazyLoaded())
            {
                LoadLazyProperties(true);
            }

            // Each value is written at the index of its named column, so arr must have one slot
            // per column of dt and the column order does not matter; a missing column gives
            // IndexOf -1, and the assignment then throws IndexOutOfRangeException.
            arr[dt.Columns.IndexOf(AleaRole.MEMBER_ID)] = this.m_ID;
            arr[dt.Columns.IndexOf(AleaRole.MEMBER_IDPROJECTORMODEL)] = this.m_IDProjectOrModel;
            arr[dt.Columns.IndexOf(AleaRole.MEMBER_NAME)] = this.m_Name;
            // A null Description is stored as null; only ChildOrder is translated to DBNull.Value
            // here.
            arr[dt.Columns.IndexOf(AleaRole.MEMBER_DESCRIPTION)] = this.m_Description;
            if (this.m_ChildOrder.Null)
            {
                arr[dt.Columns.IndexOf(AleaRole.MEMBER_CHILDORDER)] = DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(AleaRole.MEMBER_CHILDORDER)] = this.m_ChildOrder.Value;
            }
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (IsValid)
            {

            }
        }

        /// <summary>
        /// Saves the role row only if it is checked out or new, then the authorization objects,
        /// then the permissions, and returns false at the first step that fails; an invalid role
        /// skips every step and returns true.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (this.IsValid)
            {
                // The role's own row comes before its children, whose collections are selected by
                // IDRole equal to this role's key.
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!this.Update(throwException))
                    {
                        return false;
                    }
                }
                // A collection that was never opened is skipped, because none of its members can
                // have been loaded and changed.
                if (this.m_RoleAuthorizationObjects != null)
                {
                    if (!this.m_RoleAuthorizationObjects.UpdateChilds(recursive, throwException))
                    {
                        return false;
                    }
                }

                if (this.m_RolePermissions != null)
                {
                    if (!this.m_RolePermissions.UpdateChilds(recursive, throwException))
                    {
                        return false;
                    }
                }
            }

            return true;
        }

        // read-only primary key
        public string ID
        {
            // The Guid's default string form; an unset key yields the all-zero Guid text rather
            // than an empty string.
            [Description("read-only ID of the data object"), DispId(50000)]
            get { return this.m_ID.ToString(); }
        }

        // Reference to the collection
        public AleaRoles Parent
        {
            [Description("Returns the parent object."), DispId(50001)]
            get
            {
                OnAccess();
                // The cast gives null for a role built without a parent and throws
                // InvalidCastException if the parent is some other collection type.
                return (AleaRoles)this.m_Parent;
            }
        }

        public AleaRoleHistories History
        {
            [Description("return the AleaRoleHistories collection"), DispId(50002)]
            get
            {
                try
                {

                    // A new history collection is built on every access and nothing is cached, so
                    // two reads return two separate instances.
                    AleaRoleHistories LCol = new AleaRoleHistories(this.Root);
                    LCol.Init(this);
                    return LCol;

                }
                catch (Exception LException)
                {
                    throw new COMTreeException(LException);
                }
            }
        }

        public Alea Alea
        {
            [Description("Referenced ID of either project or any model"), DispId(110)]
            get
            {
                try
                {
                    if (this.m_IDProjectOrModel != Guid.Empty)
                    {
                        // Builds a fresh Aleas collection with no parent, narrows it with a where
                        // clause on the one ID, then looks the member up by Guid in that small
                        // collection.
                        Aleas LCollection = this.Root.Factory.CreateAleas(null, this.IsReadOnly);
                        // The clause has the form WC_PREFIX + ID='key', with the key in upper-case
                        // Guid text.
                        LCollection.Init(DataObjectBase.WC_PREFIX + "ID" + "='" + this.m_IDProjectOrModel.ToString().ToUpper() + "'");
                        return LCollection.ItemByGuid(this.m_IDProjectOrModel);
                    }
                    else
                    {
                        // This exception is thrown inside the try block, so callers receive it
                        // wrapped in COMTreeException.
                        throw new EmptyMemberPropertyException(this.ObjectType(), Identification(), "Alea");
                    }
                }
                catch (Exception LException)
                {
                    throw new COMTreeException(LException);
                }
            }
            set
            {
                try
                {
                    // When CanChange returns false the setter does nothing and returns normally.
                    if (this.CanChange(true))
                    {
                        if (value != null)
                        {
                            // Both objects must share the same Root instance; otherwise the error
                            // reports this role's CosID as the expected value and the other
                            // object's CosID as the value found.
                            if (this.Root == value.Root)
                            {
                                this.m_IDProjectOrModel = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(
                                    InconsistentMemberPropertyException.Property.Root, this.ObjectType(),
                                    this.Root.CosID, value.Root.CosID);
                            }
                        }
                        else
                        {
                            // Null is rejected, so a set reference cannot be cleared through this
                            // setter.
                            throw new DWCoreEmptyArgumentException("Alea");
                        }
                        // SetChanged is reached only after m_IDProjectOrModel has been assigned,
                        // because both error branches throw before it.
                        this.SetChanged();
                    }
                }
                catch (Exception LException)
                {
                    throw new COMTreeException(LException);
                }
            }
        }

        public string Name
        {
            [Description("Unique name of the role within the parent"), DispId(120)]
            get
            {
                this.OnAccess();
                return this.m_Name;
            }
            // Stores any value, null included, with no uniqueness check here.
            set
            {
                if (this.CanChange(true))
                {
                    this.m_Name = value;
                    SetChanged();
                }
            }
        }

        public string Description
        {
            [Description("Description of the role"), DispId(130)]
            get
            {
                this.OnAccess();
                return this.m_Description;
            }
            // Null is accepted and UpdateMember writes it back as null.
            set
            {
                if (this.CanChange(true))
                {
                    this.m_Description = value;
                    SetChanged();
                }
            }
        }

        public DoubleValue ChildOrder
        {
            [Description("ChildOrder for the ranking of roles in case of preferred role"), DispId(140)]
            get
            {
                this.OnAccess();
                return this.m_ChildOrder;
            }
            // Replaces the whole DoubleValue held by the role, then marks the role changed.
            set
            {
                if (this.CanChange(true))
                {
                    this.m_ChildOrder = value;
                    this.SetChanged();
                }
            }
        }
        public AleaRolePermissions AleaRolePermissions
        {
            [Description("Returns the main AleaRolePermissions collection."), DispId(108700)]
            get
            {
                try
                {
                    // Created once, and only when the role has a key; for an unkeyed role the
                    // getter returns null rather than an empty collection.
                    if (m_RolePermissions == null && Identification() != Guid.Empty)
                    {
                        m_RolePermissions = Root.Factory.CreateAleaRolePermissions(this, IsReadOnly);
                        // Selects the permissions whose IDRole equals this role's key in
                        // upper-case Guid text.
                        m_RolePermissions.Init(DataObjectBase.WC_PREFIX + "IDRole" + "='" + Identification().ToString().ToUpper() + "'");
                    }
                    return m_RolePermissions;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }
        public AleaRoleAuthorizationObjects AleaRoleAuthorizationObjects
        {
            [Description("Returns the main AleaRoleAuthorizationObjects collection."), DispId(105400)]
            get
            {
                try
                {
                    // Same lazy rule as for permissions: built once, and only when the key is not
                    // Guid.Empty; otherwise null is returned.
                    if (m_RoleAuthorizationObjects == null && Identification() != Guid.Empty)
                    {
                        m_RoleAuthorizationObjects = Root.Factory.CreateAleaRoleAuthorizationObjects(this, IsReadOnly);
                        // Selects the authorization objects whose IDRole equals this role's key.
                        m_RoleAuthorizationObjects.Init(DataObjectBase.WC_PREFIX + "IDRole" + "='" + Identification().ToString().ToUpper() + "'");
                    }
                    return m_RoleAuthorizationObjects;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }
    }

    // Container for AleaRegisterredModelRolePermission
    [Guid("c14ae031-cbe1-43c7-aa7e-4b0e03618062")]
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("The collection object for data type AleaRegisterredRolePermission")]
    public class AleaRegisterredRolePermissions : DataCollectionBase
    {
        protected internal AleaRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        { }

        /// <summary>
        /// internal enumerator, not for COM
        /// </summary>
        internal AleaRegisterredRolePermissionsEnumerator GetStrongEnumerator()
        {
            // Runs the timestamp check and OnAccess first, then enumerates m_Collection.Values
            // directly, so the order is that of the underlying store.
            CheckTimeStamp();
            OnAccess();
            return new AleaRegisterredRolePermissionsEnumerator(m_Collection.Values.GetEnumerator());
        }


        [Description("Returns a AleaRegisterredRolePermission object by key. the function returns an exception if the key does not exist.")]
        [DispId(50000)]
        public AleaRegisterredRolePermission ItemByGuid(string key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // A malformed key string makes new Guid throw a FormatException, and a null key
                // makes it throw ArgumentNullException; both are wrapped in COMTreeException, like
                // the not-found case below.
                object obj = m_Collection[new Guid(key)];
                if (obj == null)
                {
                    // A key that is absent from m_Collection yields null and becomes this
                    // exception, which the catch block then wraps.
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                else
                {
                    return (AleaRegisterredRolePermission)obj;
                }
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Guid overload for internal callers; it behaves like the string version but cannot fail
        /// on parsing.
        /// </summary>
        internal AleaRegisterredRolePermission ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                object obj = m_Collection[key];
                if (obj == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                else
                {
                    return (AleaRegisterredRolePermission)obj;
                }
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        [Description("Returns a AleaRegisterredRolePermission object by numeric index. The function returns null if no AleaRegisterredRolePermission object with the given index was found.")]
        [DispId(50001)]
        public AleaRegisterredRolePermission Item(int Index)
        {
            // Item walks the enumerator counting from zero, so Index 2 returns the third member; a
            // negative Index or one past the end returns null, and each call costs up to a full
            // pass.
            int idx = -1;
            AleaRegisterredRolePermission obj = null;

            try
            {
                AleaRegisterredRolePermissionsEnumerator cEnum = GetStrongEnumerator();
                while (cEnum.MoveNext())
                {
                    idx++;
                    obj = cEnum.Current;
                    if (idx == Index)
                    {
                        return obj;
                    }
                }
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }

            return null;
        }

        [Description("Returns the deleted AleaRegisterredRolePermissions which were moved to the trashcan. A checkin empties the trashcan.")]
        [DispId(50005)]
        public AleaRegisterredRolePermissions Trashcan()
        {
            try
            {
                CheckTimeStamp();
                OnAccess();

                // Builds a detached, read-only trash collection that shares this collection's Root
                // and has no parent.
                AleaRegisterredRolePermissions Col = new AleaRegisterredRolePermissions(null, true);
                Col.m_isTrash = true;
                Col.SetRoot(Root);
                foreach (DictionaryEntry obj in m_trashcan)
                {
                    AleaRegisterredRolePermission mod = (AleaRegisterredRolePermission)(obj.Value);
                    // Null entries in m_trashcan are skipped.
                    if (mod != null)
                    {
                        Col.m_Collection.Add(mod.Identification(), mod);
                    }
                }
                // If the trashcan holds nothing locally, the trash collection is refreshed and
                // whatever it loads is copied into m_trashcan so later calls find it.
                if (Col.Count == 0)
                {
                    try
                    {
                        Col.Refresh(true);
                        foreach (DataObjectBase x in Col)
                        {
                            m_trashcan[x.Identification()] = x;
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failed refresh is only logged; the method then returns null as for an
                        // empty trashcan.
                        AlnoLix.Tools.Log.LOG.WriteError(ex);
                    }
                }
                // An empty result is returned as null, never as an empty collection.
                if (Col.Count == 0)
                {
                    return null;
                }
                else
                {
                    return Col;
                }
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            // This type string, not the class name, appears in the exceptions this collection
            // throws.
            return "RegisterredModelRolePermission";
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

        internal override bool CheckoutEnabled()
        {
            return true;
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The member key comes from the identification column of the row.
            Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            AleaRegisterredRolePermission factoryModel = Root.Factory.CreateAleaRegisterredRolePermission(ID, this, IsReadOnly);
            // A member that is valid and checked out keeps its current field values; otherwise it
            // is refreshed from the row.
            if (factoryModel != null && (!factoryModel.IsValid || !factoryModel.IsCheckedout)) { factoryModel.Refresh(dr); }
            try
            {
                // Any failure from here on, including a missing StampStatus column, a value that
                // will not convert, or a null factoryModel, is swallowed, and the member is
                // returned without status initialisation or PostInitialize.
                AlnoLix.ServerAPI.Database.EObjectStatus objectStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)(Convert.ToInt32(dr["StampStatus"]));
                factoryModel.InitStatus(objectStatus, false);
                factoryModel.PostInitialize();
            }
            catch
            {
            }
            return factoryModel;
        }
        [Description("Create a new AleaRegisterredRolePermission object and add it to the collection")]
        [DispId(50010)]
        public AleaRegisterredRolePermission Add()
        {
            try
            {
                // OnAccess runs before the read-only test, so it runs on read-only collections as
                // well.
                OnAccess();
                AleaRegisterredRolePermission newModel = null;
                if (this.IsReadOnly == false)
                {
                    // Every new member gets a fresh random Guid; no row exists for it until it is
                    // saved.
                    Guid newID = System.Guid.NewGuid();
                    AleaRegisterredRolePermission factoryModel = Root.Factory.CreateAleaRegisterredRolePermission(newID, this, IsReadOnly);
                    // If the factory returns null, nothing is added and the method returns null.
                    if (factoryModel != null)
                    {
                        factoryModel.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                        // An exact type match, so the link is set only when the parent is an
                        // AleaRolePermission and not a subclass; a null m_Parent throws
                        // NullReferenceException, which is wrapped like the other errors.
                        if (this.m_Parent.GetType() == typeof(AleaRolePermission))
                        {
                            factoryModel.AleaRolePermission = (AleaRolePermission)(this.m_Parent);
                        }
                        // The parent link and New status are set before PostInitialize and before
                        // the member joins the collection.
                        factoryModel.PostInitialize();
                        AddMemberToCollection(factoryModel);
                        newModel = factoryModel;
                    }
                }
                else
                {
                    throw new CollectionIsReadOnlyException(ObjectType());
                }
                return newModel;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Typed wrapper over the store's enumerator; Current casts each value and throws
        /// InvalidCastException for a value of another type.
        /// </summary>
        internal class AleaRegisterredRolePermissionsEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public AleaRegisterredRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public AleaRegisterredRolePermission Current
            {
                get
                {
                    Object obj = baseEnumerator.Current;
                    return (AleaRegisterredRolePermission)obj;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }

    [Serializable]
    [Guid("AEECD49D-E89E-46ec-9358-3CAA3E7639A9")]
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class COMTreeException : ApplicationException
    {
        public COMTreeException()
        {
        }

        public COMTreeException(string Message)
            : base(Message)
        {
        }

        /// <summary>
        /// Keeps the caller's message and, for a non-null inner exception, takes Source from it,
        /// clears HelpLink and derives HResult.
        /// </summary>
        public COMTreeException(string Message, Exception innerException)
            : base(Message, innerException)
        {
            if (innerException != null)
            {
                // Base code for HResults derived here.
                uint treeMsgID = 0x82000000;

                this.HelpLink = string.Empty;
                this.Source = innerException.Source;

                if (innerException is COMTreeException)
                {
                    // A wrapped COMTreeException passes its HResult through unchanged, read via
                    // HResult2, so nesting does not change the code.
                    this.HResult = ((COMTreeException)innerException).HResult2();
                }
                else if (innerException is Torvodex.Common.DWException)
                {
                    // ErrorNumber is added to the base code and the sum is cast to int; for
                    // example ErrorNumber 1501 gives 0x820005DD, which comes out as the negative
                    // int -2113927715.
                    this.HResult = (int)(treeMsgID + ((Torvodex.Common.DWException)innerException).ErrorNumber);
                }
                else
                {
                    // Any other exception gets the bare base code and is logged in detail.
                    this.HResult = (int)treeMsgID;

                    // The empty catch makes sure a failure while logging never stops the exception
                    // from being built.
                    try
                    {
                        //
                        // Logging of innermost exception message and inner exception and their stack trace
                        //
                        AlnoLix.Tools.Log.LOG.WriteError(this.Message);
                        // Writes each message from the outermost inner exception down to the
                        // innermost, each prefixed with +inner.
                        Exception LInnerException = innerException;
                        while (LInnerException != null)
                        {
                            AlnoLix.Tools.Log.LOG.WriteError("+inner:" + LInnerException.Message);
                            LInnerException = LInnerException.InnerException;
                        }

                        if (innerException != null && innerException.StackTrace != null)
                        {
                            // Line breaks are turned into LF before splitting so each stack frame
                            // lands in one numbered log line; a trailing break produces one empty
                            // last entry.
                            string[] CSNStack = innerException.StackTrace.Replace("\r\n", "\n").Split('\n');
                            for (int iii = 0; iii < CSNStack.GetLength(0); iii++)
                            {
                                AlnoLix.Tools.Log.LOG.WriteError(
                                    string.Format("+innerstack {0}: {1}", iii, CSNStack[iii]));
                            }
                        }
                        // Also logs the stack at the point where the wrapper is created, with file
                        // and line details where available.
                        string[] CSNStack2 = new System.Diagnostics.StackTrace(true).ToString().Replace("\r\n", "\n").Split('\n');
                        for (int iii = 0; iii < CSNStack2.GetLength(0); iii++)
                        {
                            AlnoLix.Tools.Log.LOG.WriteError(
                                string.Format("+stack {0}: {1}", iii, CSNStack2[iii]));
                        }
                    }
                    catch
                    {
                    }
                }
            }
        }

        /// <summary>
        /// Same rules as the constructor above, except that the message is the joined message chain
        /// of the inner exception.
        /// </summary>
        public COMTreeException(Exception innerException)
            : base(COMTreeException.GetCompleteMessage(innerException), innerException)
        {
            // A null inner exception leaves an empty message, no logging and the default HResult.
            if (innerException != null)
            {
                uint treeMsgID = 0x82000000;

                this.HelpLink = string.Empty;
                this.Source = innerException.Source;

                if (innerException is COMTreeException)
                {
                    this.HResult = ((COMTreeException)innerException).HResult2();
                }
                else if (innerException is Torvodex.Common.DWException)
                {
                    this.HResult = (int)(treeMsgID + ((Torvodex.Common.DWException)innerException).ErrorNumber);
                }
                else
                {
                    this.HResult = (int)treeMsgID;

                    try
                    {
                        //
                        // Logging of innermost exception message and inner exception and their stack trace
                        //
                        AlnoLix.Tools.Log.LOG.WriteError(this.Message);
                        Exception LInnerException = innerException;
                        while (LInnerException != null)
                        {
                            AlnoLix.Tools.Log.LOG.WriteError("+inner:" + LInnerException.Message);
                            LInnerException = LInnerException.InnerException;
                        }

                        if (innerException != null && innerException.StackTrace != null)
                        {
                            string[] CSNStack = innerException.StackTrace.Replace("\r\n", "\n").Split('\n');
                            for (int iii = 0; iii < CSNStack.GetLength(0); iii++)
                            {
                                AlnoLix.Tools.Log.LOG.WriteError(
                                    string.Format("+innerstack {0}: {1}", iii, CSNStack[iii]));
                            }
                        }
                        string[] CSNStack2 = new System.Diagnostics.StackTrace(true).ToString().Replace("\r\n", "\n").Split('\n');
                        for (int iii = 0; iii < CSNStack2.GetLength(0); iii++)
                        {
                            AlnoLix.Tools.Log.LOG.WriteError(
                                string.Format("+stack {0}: {1}", iii, CSNStack2[iii]));
                        }
                    }
                    catch
                    {
                    }
                }
            }
        }

        /// <summary>
        /// Lets the exception cross serialization boundaries; no extra fields are restored.
        /// </summary>
        protected COMTreeException(
          System.Runtime.Serialization.SerializationInfo Info,
          System.Runtime.Serialization.StreamingContext Context)
            : base(Info, Context)
        {
        }

        /// <summary>
        /// Returns a string containing all messages, separated by a "-".
        /// </summary>
        /// <param name="innerException">An exception</param>
        /// <returns>The messages</returns>
        internal static string GetCompleteMessage(Exception innerException)
        {
            // Walks outward-in and skips a message identical to the one just appended: messages A,
            // A, B give "A - B", while A, B, A give "A - B - A"; null input gives an empty string.
            Exception LException = innerException;
            string strLastMessage = string.Empty;
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            while (LException != null)
            {
                if (LException.Message != strLastMessage)
                {
                    if (sb.Length > 0)
                    {
                        sb.Append(" - ");
                    }
                    sb.Append(LException.Message);
                    strLastMessage = LException.Message;
                }
                LException = LException.InnerException;
            }
            string msg = sb.ToString();

            return msg;
        }

        /// <summary>
        /// Exposes HResult so that another COMTreeException can copy it.
        /// </summary>
        internal int HResult2()
        {
            return this.HResult;
        }
    }

    [Serializable, Guid("015C5FD8-E420-4e64-9A71-2C1B558C6E4E"), ComVisible(true)]
    [Description("Exception indicating that the object is checked out by another user.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class CheckedOutByAnotherUserException : DWCoreException
    {
        /// <summary>
        /// Each exception below passes a fixed number, a resource message and its arguments to
        /// DWCoreException.
        /// </summary>
        public CheckedOutByAnotherUserException(string type, Guid id, string user)
            : base(1500, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_CheckedOutByAnotherUserException, type, id, user)
        {
        }
    }

    [Serializable, Guid("DE1A67B9-C87E-448e-B07D-BFFA9B1DBF3E"), ComVisible(true)]
    [Description("Exception indicating that the member does not exist in repository. Or the member is not accessible due to missing permissions.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class MemberDoesNotExistOrIsNotAccessibleException : DWCoreException
    {
        public MemberDoesNotExistOrIsNotAccessibleException(string type, Guid id)
            : base(1501, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_MemberDoesNotExistOrIsNotAccessibleException, type, id)
        {
        }
        /// <summary>
        /// Same number and message as the Guid overload, used when the caller has a key string
        /// rather than a Guid.
        /// </summary>
        public MemberDoesNotExistOrIsNotAccessibleException(string type, string name)
            : base(1501, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_MemberDoesNotExistOrIsNotAccessibleException, type, name)
        { }

    }

    [Serializable, Guid("0A4C1413-1B96-42b7-B098-91C62C83E732"), ComVisible(true)]
    [Description("Exception indicating that the member is still referenced and cannot be deleted.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class DeletedMemberStillReferencedException : DWCoreException
    {
        public DeletedMemberStillReferencedException(string type, Guid id)
            : base(1502, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_DeletedMemberStillReferencedException, type, id)
        {
        }
    }

    [Serializable, Guid("EC83AB3C-D3F6-48cd-B82A-236C1A2A3487"), ComVisible(true)]
    [Description("Exception indicating that the member isn't checked out by the user.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class MemberIsNotCheckedOutException : DWCoreException
    {
        public MemberIsNotCheckedOutException(string type, Guid id)
            : base(1503, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_MemberIsNotCheckedOutException, type, id)
        {
        }
    }

    [Serializable, Guid("F7046745-BC6A-43d7-82EA-DCA6B547B948"), ComVisible(true)]
    [Description("Exception indicating that a member property is inconsistent.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class InconsistentMemberPropertyException : DWCoreException
    {
        public enum Property
        {
            ID, Root, Name
        }

        /// <summary>
        /// The message is chosen by the property that disagrees, followed by the expected and the
        /// actual Guid.
        /// </summary>
        public InconsistentMemberPropertyException(Property property, string type, Guid idExpected, Guid id)
            : base(1504, GetMessage(property), type, idExpected, id)
        {
        }

        private static string GetMessage(Property property)
        {
            switch (property)
            {
                case Property.ID:
                    return AlnoLix.Resource.Strings_Exceptions.Exp_Tree_InconsistentMemberPropertyException_ID;
                case Property.Root:
                    return AlnoLix.Resource.Strings_Exceptions.Exp_Tree_InconsistentMemberPropertyException_Root;
                case Property.Name:
                    return AlnoLix.Resource.Strings_Exceptions.Exp_Tree_InconsistentMemberPropertyException_Name;
                // Reached only for an integer cast to Property outside its three named values.
                default:
                    return "<wrong property>";
            }
        }
    }

    [Serializable, Guid("A4911EA8-C1BA-468f-9C1B-DED7F503553B"), ComVisible(true)]
    [Description("Exception indicating that the member was already deleted.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class MemberAlreadyDeletedException : DWCoreException
    {
        public MemberAlreadyDeletedException(string type, Guid id)
            : base(1505, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_MemberAlreadyDeletedException, type, id)
        {
        }
    }

    [Serializable, Guid("27B1DD90-A741-4295-B428-179169D88067"), ComVisible(true)]
    [Description("Exception indicating that the collection is read-only.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class CollectionIsReadOnlyException : DWCoreException
    {
        /// <summary>
        /// Message for a refused Add, as thrown by AleaRegisterredRolePermissions.Add.
        /// </summary>
        public CollectionIsReadOnlyException(string type)
            : base(1509, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_CollectionIsReadOnlyException_Add, type)
        {
        }

        /// <summary>
        /// Message for a refused checkout of the given member.
        /// </summary>
        public CollectionIsReadOnlyException(string type, Guid id)
            : base(1509, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_CollectionIsReadOnlyException_Checkout, type, id)
        {
        }
    }

    [Serializable, Guid("07D1822B-8608-4bbf-AE12-46F021860001"), ComVisible(true)]
    [Description("Exception indicating that a new class factory is already set")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class ClassFactoryAlreadySetException : DWCoreException
    {
        /// <summary>
        /// The factory's full type name goes into the message; a null factory throws
        /// NullReferenceException before the base constructor runs.
        /// </summary>
        public ClassFactoryAlreadySetException(object factory)
            : base(1511, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_ClassFactoryAlreadySetException, factory.GetType().FullName)
        {
        }
    }

    [Serializable, Guid("95A78A50-6970-4ec1-A7FE-BE9805DFE515"), ComVisible(true)]
    [Description("Exception indicating that the class factory we want to set cannot be changed, bacause the internal one has been already used.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class ClassFactoryAlreadyUsedException : DWCoreException
    {
        public ClassFactoryAlreadyUsedException(object factory)
            : base(1512, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_ClassFactoryAlreadyUsedException, factory.GetType().FullName)
        {
        }
    }

    [Serializable, Guid("8972F3C1-4896-4ad9-8518-4A96654DAA5A"), ComVisible(true)]
    [Description("Exception indicating that the user is not logged in to the tree.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class NotLoggedInException : DWCoreException
    {
        public NotLoggedInException()
            : base(1514, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_NotLoggedInException)
        {
        }
    }

    [Serializable, Guid("CA1E31EE-CCC4-4f27-9136-6B015B5B3D43"), ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class EmptyMemberPropertyException : DWCoreException
    {
        /// <summary>
        /// Names the empty property, as the Alea getter does with "Alea".
        /// </summary>
        public EmptyMemberPropertyException(string type, Guid id, string property)
            : base(1515, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_EmptyMemberPropertyException, type, id, property)
        {
        }
    }

    [Serializable, Guid("1790BDDA-9E48-4484-81F2-0BBC689E4320"), ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class InvalidDatabaseProviderType : DWCoreException
    {
        public InvalidDatabaseProviderType()
            : base(1515, AlnoLix.Resource.Strings_Exceptions.Exp_Tree_InvalidDatabaseProviderTypeException)
        { }
    }
}
