/*
 * Manages a COM-visible collection of Permission objects kept in the inherited m_Collection under
 * their GUIDs. Lookups by GUID, index and name first run CheckTimeStamp and OnAccess, either
 * directly or through GetStrongEnumerator, and report failures as COMTreeException. CreateMember
 * builds a factory-made Permission from a database row, and Add creates a new one with a fresh
 * GUID. Trashcan assembles a separate read-only collection of deleted members. The enum methods
 * turn an enum value into a GUID through its EnumMetaIdentificationAttribute and hand it to
 * ItemByGuid.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Collections;
using System.ComponentModel;

namespace FendeZo
{
    [ComVisible(true)]
    [Guid("0d1e7e75-b5cf-4b9e-8b9c-e9aa3d4cc86f")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("The collection object for data type Permission")]
    public class Permissions : DataCollectionBase
    {
        #region Constructor
        /// <summary>
        /// ReadOnly goes to the base; Add checks it, and every factory call passes it on to the new
        /// member.
        /// </summary>
        protected internal Permissions(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        internal PermissionsEnumerator GetStrongEnumerator()
        {
            // Any caller that enumerates runs the timestamp check and the access hook first, so
            // Item, Name and ContainsName get both steps before they read values.
            CheckTimeStamp();
            OnAccess();
            // The enumerator runs over Values, which hold the Permission objects themselves with
            // no key pairs.
            return new PermissionsEnumerator(m_Collection.Values.GetEnumerator());
        }

        #endregion

        #region Implementation COMTree
        [DispId(50000)]
        [Description("Returns a Permission object by key. the function returns an exception if the key does not exist.")]
        public Permission ItemByGuid(string key)
        {
            try
            {
                this.CheckTimeStamp();
                this.OnAccess();
                // new Guid throws for a null or malformed string. That error is wrapped the same
                // way as a missing key.
                Object ret = m_Collection[new System.Guid(key)];
                // A key with no member is reported as MemberDoesNotExistOrIsNotAccessibleException
                // instead of being returned as null.
                if (ret == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);

                return (Permission)ret;
            }
            catch (Exception e)
            { throw new COMTreeException(e); }
        }

        /// <summary>
        /// The same lookup for callers that already hold a Guid; every enum method below ends here.
        /// </summary>
        internal Permission ItemByGuid(System.Guid key)
        {
            try
            {
                this.CheckTimeStamp();
                this.OnAccess();
                Object ret = m_Collection[key];
                if (ret == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);

                return (Permission)ret;
            }
            catch (Exception e)
            { throw new COMTreeException(e); }
        }

        [DispId(50001)]
        [Description("Returns a Permission object by numeric index. The function returns null if no Permission object with the given index was found.")]
        public Permission Item(int Index)
        {
            try
            {
                // Starting at -1 makes the first value index 0. With three members, Index 2
                // returns the last one and Index 3 or -1 returns null. The order follows
                // m_Collection's enumeration, not names.
                int count = -1;
                Permission item = null;

                PermissionsEnumerator iter = GetStrongEnumerator();
                while (iter.MoveNext())
                {
                    ++count;
                    item = iter.Current;
                    if (count == Index)
                        return item;
                }
                return null;
            }
            catch (Exception e)
            { throw new COMTreeException(e); }
        }

        [DispId(50002)]
        [Description("Returns a Permission by name. Returns an exception if no Permission object with name memberName was found.")]
        public Permission ItemByName(string memberName)
        {
            try
            {
                this.CheckTimeStamp();
                this.OnAccess();
                // Name enumerates through GetStrongEnumerator, so the timestamp check and access
                // hook run a second time inside it.
                Permission ret = Name(memberName);
                if (ret == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);

                return ret;
            }
            catch (Exception e)
            { throw new COMTreeException(e); }
        }

        [DispId(50003)]
        [Description("Tests if the member with the name is contained in this collection.")]
        public bool ContainsName(string name)
        {
            // Has no try block, so an exception from the timestamp check or the access hook
            // reaches the caller unwrapped.
            return !(Name(name) == null);
        }

        private Permission Name(string membername)
        {
            // A null name matches nothing and skips the enumeration.
            if (membername == null)
                return null;

            Permission item = null;

            PermissionsEnumerator iter = GetStrongEnumerator();
            while (iter.MoveNext())
            {
                item = iter.Current;
                // Both sides are upper-cased with the current culture, so "read" finds a member
                // named "Read". Members with a null Name are skipped, and the first match wins.
                if (item != null && item.Name != null && item.Name.ToUpper().Equals(membername.ToUpper()))
                    return item;
            }
            return null;
        }

        /// <summary>
        /// Returns the deleted <see cref="Permission"/> which were moved to the trashcan.
        /// A checkin empties the trashcan.
        /// </summary>
        [DispId(50005)]
        [Description("Returns the deleted Permissions which were moved to the trashcan. A checkin empties the trashcan.")]
        public Permissions Trashcan()
        {
            try
            {
                this.CheckTimeStamp();
                this.OnAccess();
                // The result has no parent, is read-only and is flagged as trash. It is a new
                // collection that only shares member objects with this one.
                Permissions result = new Permissions(null, true);
                result.m_isTrash = true;
                result.SetRoot(this.Root);

                Permission member;
                // Copies the members already held in m_trashcan, keyed by their identification;
                // null entries are skipped.
                foreach (DictionaryEntry entry in m_trashcan)
                {
                    member = (Permission)entry.Value;
                    if (member != null)
                        result.m_Collection.Add(member.Identification(), member);
                }
                // When nothing is held in memory, the trash collection is refreshed and whatever
                // it then contains is copied back into m_trashcan, so the next call can serve it
                // from there.
                if (result.Count == 0)
                {
                    try
                    {
                        result.Refresh(true);
                        foreach (DataObjectBase obj in result)
                            m_trashcan[obj.Identification()] = obj;
                    }
                    catch (Exception e)
                    {
                        // A failed refresh is only logged; the method then continues as for an
                        // empty trashcan.
                        LOG.WriteError(e);
                    }
                }
                // Callers get null, not an empty collection, when there are no deleted members.
                return (result.Count > 0) ? result : null;
            }
            catch (Exception e)
            { throw new COMTreeException(e); }
        }

        #endregion

        #region Implementation DataColection
        [ComVisible(false)]
        public override string ObjectType()
        {
            // This text is the type name carried by the exceptions that the lookups and Add raise.
            return "Permission";
        }


        /// <summary>
        /// returns the name of the id column of the table or the view
        /// </summary>
        /// <returns>name of the id column</returns>
        internal override string IdentificationColumn()
        {
            // CreateMember reads each member's GUID from this column.
            return "ID";
        }


        internal override bool IsSsoMember()
        {
            return false;
        }


        /// <summary>
        /// Overwrite and return true in case of this object can be parented to 
        /// different type of objects (1 to n relationship!)
        /// </summary>
        internal override bool MultipleParentType()
        {
            return true;
        }

        internal override bool CheckoutEnabled()
        {
            return true;
        }
        /// <summary>Creates objects for the collection
        /// </summary>
        /// <param name="dr">Datarow</param>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID value is converted through its string form, so a DBNull or non-GUID value
            // throws here before any member exists.
            System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
            Permission member = Root.Factory.CreatePermission(id, this, this.IsReadOnly);

            if (member != null)
            {
                // A member that is valid and already checked out keeps its current values; every
                // other member is refreshed from the row.
                if (!member.IsValid || !member.IsCheckedout)
                    member.Refresh(dr);
            }
            // Any failure while reading the status or initializing is swallowed, including a
            // missing StampStatus column, and the member is still returned.
            try
            {
                // StampStatus is read as an integer and cast to EObjectStatus. InitStatus gets
                // false here, whereas Add passes true for a new member.
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                member.InitStatus(status, false);
                member.PostInitialize();
            }
            catch { };
            return member;
        }
        #endregion

        #region Function to create new objects and add it to the list.

        [DispId(50010)]
        [Description("Create a new Permission object and add it to the collection")]
        public Permission Add()
        {
            try
            {
                // Only the access hook runs here; unlike the lookups, Add does not call
                // CheckTimeStamp.
                this.OnAccess();
                Permission item = null;
                if (!IsReadOnly)
                {
                    // Each new member gets a fresh random GUID as its identification.
                    System.Guid id = System.Guid.NewGuid();
                    Permission member = Root.Factory.CreatePermission(id, this, this.IsReadOnly);

                    if (member != null)
                    {
                        // The member is marked New and post-initialized before it joins the
                        // collection.
                        member.InitStatus(EObjectStatus.New, true);
                        member.PostInitialize();
                        AddMemberToCollection(member);
                        item = member;
                    }
                }
                else
                    throw new CollectionIsReadOnlyException(this.ObjectType());

                // Stays null when the factory returns no member; a read-only collection throws
                // instead.
                return item;
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        #region Class PermissionsEnumerator

        /// <summary>
        /// Typed wrapper used by GetStrongEnumerator over the values of m_Collection.
        /// </summary>
        internal class PermissionsEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public PermissionsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public Permission Current
            {
                get
                {
                    object myObj = this.baseEnumerator.Current;
                    // The values are Permission objects, so this is a direct cast with no
                    // DictionaryEntry to unwrap.
                    return (Permission)myObj;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
        #endregion

        #region SSO API
        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [DispId(50030)]
        [Description("Returns a SsoPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        [Obsolete("Use Root.SsoManagement.Permissions.GetSsoPemission(ESssoPermission) instead.")]
        public Permission SsoPermission(ESsoPermission enumPermission)
        {
            // Every call throws, and the wrapped exception names the obsolete signature.
            COMTreeException ex = new COMTreeException(new DWCoreMethodIsObsoleteException("Permission SsoPermission(ESsoPermission enumPermission)"));
            throw ex;
        }
        #endregion SSO API

        #region ALEA API
        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a AleaPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission AleaPermission(EAleaPermission enumPermission)
        {
            try
            {
                // Finds the EAleaPermission field named after the value and reads its
                // EnumMetaIdentificationAttribute, whose ID string is the permission's GUID.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EAleaPermission);
                // For a value not defined in the enum, ToString gives a text that names no field.
                // Field is then null, the next line throws, and the caller receives
                // COMTreeException.
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    // The type must match exactly, so subclasses of the attribute are ignored. If
                    // several attributes match, the last one read wins.
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                // An ID that is not a valid GUID string makes the Guid constructor throw. With no
                // attribute, the key becomes Guid.Empty.
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                // A GUID with no member throws from ItemByGuid instead of returning null.
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a ApplicationDataPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission ApplicationDataPermission(EApplicationDataPermission enumPermission)
        {
            try
            {
                // Same resolution as AleaPermission, reading the attribute from the
                // EApplicationDataPermission field named by the value.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EApplicationDataPermission);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a ModelPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission ModelPermission(EModelPermission enumPermission)
        {
            try
            {
                // Reads the attribute of the EModelPermission field and looks its ID up as a GUID;
                // an undefined value fails at the field lookup.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EModelPermission);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a ObjectPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission ObjectPermission(EObjectPermission enumPermission)
        {
            try
            {
                // EObjectPermission values resolve the same way: field by name, last matching
                // attribute, then ItemByGuid.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EObjectPermission);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a PlanningPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission PlanningPermission(EPlanningPermission enumPermission)
        {
            try
            {
                // Resolves an EPlanningPermission value through its field attribute; an ID that is
                // not a GUID string throws before any lookup.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EPlanningPermission);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a ProjectPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission ProjectPermission(EProjectPermission enumPermission)
        {
            try
            {
                // EProjectPermission fields carry the GUID in their
                // EnumMetaIdentificationAttribute, which is read here by reflection.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EProjectPermission);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a ReportCatalogPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission ReportCatalogPermission(EReportCatalogPermission enumPermission)
        {
            try
            {
                // Same reflection steps for EReportCatalogPermission; a missing member is reported
                // by ItemByGuid.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EReportCatalogPermission);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a RepositoryPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission RepositoryPermission(ERepositoryPermission enumPermission)
        {
            try
            {
                // Resolves ERepositoryPermission values through the attribute on the field of the
                // same name.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(ERepositoryPermission);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a Unknown by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission Unknown(EUnknown enumPermission)
        {
            try
            {
                // EUnknown values use the same attribute lookup; without an attribute the key
                // becomes Guid.Empty.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EUnknown);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }

        /// <summary>
        /// Returns a <see cref="Permission"/> by enum.
        /// Returns an exception if no <see cref="Permission"/> object for this enum was found.
        /// </summary>
        /// <returns><see cref="Permission"/> object  or exception</returns>
        [Description("Returns a VisualFrameworkPermission by enum. Returns an exception if no Permission object for this enum was found.")]
        public Permission VisualFrameworkPermission(EVisualFrameworkPermission enumPermission)
        {
            try
            {
                // EVisualFrameworkPermission fields are resolved like the other enums, by name,
                // attribute, then GUID lookup.
                EnumMetaIdentificationAttribute metaOBfound = null;
                Type type = typeof(EVisualFrameworkPermission);
                System.Reflection.FieldInfo Field = type.GetField(enumPermission.ToString());
                object[] attribs = Field.GetCustomAttributes(false);

                for (int i = 0; i < attribs.Length; i++)
                {
                    if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        metaOBfound = (EnumMetaIdentificationAttribute)attribs[i];
                    }
                }
                Guid permissionID = (metaOBfound != null) ? new Guid(metaOBfound.ID) : System.Guid.Empty;
                return ItemByGuid(permissionID);
            }
            catch (Exception e) { throw new COMTreeException(e); }
        }
        #endregion ALEA API
        #endregion
    }
}
