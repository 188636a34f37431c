/*
 * Represents one stored variable value row: an ID, a project variable id, a user id and a text
 * Content. RefreshMember reads the three ids eagerly. Content is loaded lazily through LoadLazy
 * and can be released again by FreeUnchangedLazyProperties while it is unchanged; m_Lazy_Content
 * and m_Changed_Content record those two states. Setters go through CanChange and SetChanged, and
 * UpdateMember loads any pending lazy data before copying all four fields into the row array for
 * saving. SetContentWithoutCheckout is a separate path that writes Content straight to the
 * database in one UPDATE statement.
 */
namespace AlnoLix.Tree
{
    using System;
    using System.Collections.Specialized;
    using System.Data;
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;

    public class ProjectVariableValue : DataObjectBase
    {
        /// <summary>
        /// DataMembers, RefreshMember, UpdateMember and LoadLazy all address row columns through
        /// these member-name constants.
        /// </summary>
        internal const string CLASSNAME = "ProjectVariableValue";

        internal const string OBJECT_TYPE = "ProjectVariableValue";

        internal const bool OBJECTGROUP_SSO = false;

        internal const string MEMBER_ID = "ID";

        internal const string MEMBER_IDPROJECTVARIABLE = "IDProjectVariable";

        internal const string MEMBER_IDUSER = "IDUser";

        internal const string MEMBER_CONTENT = "Content";

        private Guid m_ID;

        private Guid m_IDProjectVariable;

        private Guid m_IDUser;

        private string m_Content;

        /// <summary>
        /// True once m_Content holds data that was loaded or assigned in memory; false means
        /// Content has not been fetched yet or was freed.
        /// </summary>
        private bool m_Lazy_Content;

        /// <summary>
        /// True while Content holds an assignment that has not been saved; it keeps the value from
        /// being freed and is cleared after an update.
        /// </summary>
        private bool m_Changed_Content;

        public static string Property_ID
        {
            get
            {
                return MEMBER_ID;
            }
        }

        public static string Property_IDProjectVariable
        {
            get
            {
                return MEMBER_IDPROJECTVARIABLE;
            }
        }

        public static string Property_IDUser
        {
            get
            {
                return MEMBER_IDUSER;
            }
        }

        public static string Property_Content
        {
            get
            {
                return MEMBER_CONTENT;
            }
        }

        /// <summary>
        /// Lists the four columns this object maps: ID, project variable, user and content.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection
        {
            MEMBER_ID,
            MEMBER_IDPROJECTVARIABLE,
            MEMBER_IDUSER,
            MEMBER_CONTENT
        };
        }

        protected internal ProjectVariableValue(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        public override Guid Identification()
        {
            return this.m_ID;
        }

        /// <summary>
        /// Sets the identity directly; RefreshMember later overwrites it with the row's ID column.
        /// </summary>
        internal override void Identification(Guid ID)
        {
            this.m_ID = ID;
        }

        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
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
        /// This type has no display name, so an empty string is returned.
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
            return CLASSNAME;
        }

        /// <summary>
        /// There is nothing to refresh, because this object owns no child collections.
        /// </summary>
        protected override void RefreshCollections()
        {
        }

        /// <summary>
        /// Returning false means no unique name is produced for this type, which has no name among
        /// its data members.
        /// </summary>
        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Resets the loaded fields and the lazy flag after the base reset. m_ID is left as it is,
        /// so the object keeps its identity.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            this.m_IDProjectVariable = Guid.Empty;
            this.m_IDUser = Guid.Empty;
            this.m_Content = null;
            this.m_Lazy_Content = false;
        }

        internal override bool SupportLazyLoading()
        {
            return true;
        }

        /// <summary>
        /// Reads only the three id columns; LoadLazy reads Content instead.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = (DWConvertion.ToGuid(dr[MEMBER_ID].ToString()));
            this.m_IDProjectVariable = (DWConvertion.ToGuid(dr[MEMBER_IDPROJECTVARIABLE].ToString()));
            this.m_IDUser = (DWConvertion.ToGuid(dr[MEMBER_IDUSER].ToString()));
        }

        /// <summary>
        /// Lazy data is loaded first, so that an unloaded Content, still null in memory, is not
        /// copied into the row in place of the stored text. Each value goes into the array slot
        /// whose index matches its column name in dt.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            if (!LazyLoaded())
            {
                this.LoadLazyProperties(true);
            }
            arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDPROJECTVARIABLE)] = this.m_IDProjectVariable;
            arr[dt.Columns.IndexOf(MEMBER_IDUSER)] = this.m_IDUser;
            arr[dt.Columns.IndexOf(MEMBER_CONTENT)] = this.m_Content;
        }

        /// <summary>
        /// After a save, the content counts as unchanged again, which lets
        /// FreeUnchangedLazyProperties release it.
        /// </summary>
        protected override void UpdateMemberFinished()
        {
            this.m_Changed_Content = false;
        }

        /// <summary>
        /// Does nothing on an invalid object. Otherwise it loads when Content has not been loaded
        /// yet or when refresh is true, and a DBNull column becomes null. For example, with Content
        /// already loaded and refresh false, the call keeps the in-memory text.
        /// </summary>
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (this.IsValid)
            {
                if (!this.m_Lazy_Content || (this.m_Lazy_Content && (refresh != false)))
                {
                    if (!(dr[MEMBER_CONTENT] is DBNull))
                    {
                        this.m_Content = (string)dr[MEMBER_CONTENT];
                    }
                    else
                    {
                        this.m_Content = null;
                    }
                    this.m_Lazy_Content = true;
                    this.m_Changed_Content = false;
                }
            }
        }

        /// <summary>
        /// Drops Content only when it was loaded and not changed, so unsaved edits survive. The
        /// recursive flag has no effect because there are no children.
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            if (this.m_Lazy_Content && !this.m_Changed_Content)
            {
                this.m_Lazy_Content = false;
                this.m_Content = null;
            }
        }

        /// <summary>
        /// With no child collections, only this object is saved: a valid object that is checked out
        /// or new is updated, and false comes back only when that update fails. An invalid object,
        /// or a valid one that is neither checked out nor new, returns true without saving.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (this.IsValid)
            {
                if ((this.IsCheckedout || this.IsNew) && !this.Update(throwException))
                {
                    return false;
                }
            }
            return true;
        }

        public Guid ID
        {
            get
            {
                return this.m_ID;
            }
        }

        /// <summary>
        /// The parent collection is cast to ProjectVariableValues after the access hook runs.
        /// </summary>
        public ProjectVariableValues Parent
        {
            get
            {
                this.OnAccess();
                return (ProjectVariableValues)this.m_Parent;
            }
        }

        /// <summary>
        /// Each read calls the factory again for a history collection of this object, so keep the
        /// result instead of reading the property repeatedly.
        /// </summary>
        public ProjectVariableValueHistories History
        {
            get
            {
                return this.Root().Factory.CreateProjectVariableValueHistories(this.Root(), this);
            }
        }

        public Guid ProjectVariableID
        {
            get
            {
                return this.m_IDProjectVariable;
            }

            // This internal setter stores the id directly, without CanChange or SetChanged.
            internal set
            {
                this.m_IDProjectVariable = value;
            }
        }

        public ProjectVariable ProjectVariable
        {
            // An empty id throws EmptyMemberPropertyException. Otherwise the root cache is tried
            // first. If it holds no ProjectVariable under that id, a new collection limited by a
            // where clause on the upper-case id string is initialised, and the member is taken
            // from it by Guid. A missing variable therefore yields null or an exception, as that
            // indexer decides.
            get
            {
                this.OnAccess();
                if (this.m_IDProjectVariable != Guid.Empty)
                {
                    ITreeBase objectBase = this.Root().Cache.GetObject(this.m_IDProjectVariable);
                    if (objectBase is ProjectVariable)
                    {
                        return (ProjectVariable)objectBase;
                    }
                    else
                    {
                        ProjectVariables ls = this.Root().Factory.CreateProjectVariables(null, this.IsReadOnly);
                        ls.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDProjectVariable.ToString().ToUpper() + "'");
                        return ls[this.m_IDProjectVariable];
                    }
                }
                else
                {
                    throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ProjectVariable");
                }
            }
            // The access hook runs only when the root allows setters to refresh, and nothing is
            // stored when CanChange returns false. A null value throws
            // DWCoreEmptyArgumentException, and a variable from another root throws
            // InconsistentMemberPropertyException with both CosID values. Only the variable's Guid
            // is kept.
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
                if (this.CanChange(true))
                {
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            this.m_IDProjectVariable = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("ProjectVariable");
                    }
                    this.SetChanged();
                }
            }
        }

        public Guid AuthorizationObjectID
        {
            get
            {
                return this.m_IDUser;
            }

            // This internal setter stores the user id directly and skips the checks of the
            // AuthorizationObject setter.
            internal set
            {
                this.m_IDUser = value;
            }
        }

        public AuthorizationObject AuthorizationObject
        {
            // Uses the same lookup as ProjectVariable, applied to the user id. An empty id throws,
            // the cache is tried first, and otherwise a filtered AuthorizationObjects collection
            // is initialised and indexed by the Guid.
            get
            {
                this.OnAccess();
                if (this.m_IDUser != Guid.Empty)
                {
                    ITreeBase objectBase = this.Root().Cache.GetObject(this.m_IDUser);
                    if (objectBase is AuthorizationObject)
                    {
                        return (AuthorizationObject)objectBase;
                    }
                    else
                    {
                        AuthorizationObjects ls =
                            this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
                        ls.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDUser.ToString().ToUpper() + "'");
                        return ls[this.m_IDUser];
                    }
                }
                else
                {
                    throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(),
                        "AuthorizationObject");
                }
            }
            // Follows the same rules as the ProjectVariable setter: an optional access hook, the
            // CanChange gate, rejection of null and cross-root values, and only the Guid stored
            // before SetChanged.
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }

                if (this.CanChange(true))
                {
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            this.m_IDUser = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(
                                InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID,
                                value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("AuthorizationObject");
                    }
                    this.SetChanged();
                }
            }
        }

        public string Content
        {
            // Loads Content on first read, unless the object reports its lazy data as loaded
            // already.
            get
            {
                this.OnAccess();
                if (!this.m_Lazy_Content && !this.LazyLoaded())
                {
                    this.LoadLazyProperties(true);
                }
                return this.m_Content;
            }
            // Marking Content as loaded stops a later non-refresh LoadLazy from replacing the
            // assigned text. Marking it changed stops FreeUnchangedLazyProperties from discarding
            // it before it is saved.
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
                if (this.CanChange(true))
                {
                    this.m_Content = value;
                    this.m_Lazy_Content = true;
                    this.m_Changed_Content = true;
                    this.SetChanged();
                }
            }
        }

        /// <summary>
        /// Sets Content without CanChange, SetChanged or the change flags; a null argument is
        /// stored as an empty string.
        /// </summary>
        public bool SetContentWithoutCheckout(string content)
        {
            bool bRetVal = false;

            string value = string.Empty;
            if (content != null)
            {
                value = content; 
            }
            this.m_Content = value;
            // A new object has no stored row yet, so only the in-memory value changes and false is
            // returned.
            if (!this.IsNew)
            {
                // Single quotes in the content are doubled for the SQL literal, so it's becomes
                // it''s, and the id is written in upper case.
                string sqlText = string.Format("UPDATE coVarValue SET Content='{0}' WHERE IDVarValue='{1}'", this.m_Content.Replace("'", "''"), this.m_ID.ToString().ToUpper());
                try
                {
                    ((IDWCoreSQL)this.Root().Data).ExecuteNonQuery(sqlText);
                    // True is returned only when ExecuteNonQuery completes; any exception is
                    // swallowed and leaves the result false.
                    bRetVal = true;
                }
                catch (Exception)
                {
                }
            }
            return bRetVal;
        }
    }
}
