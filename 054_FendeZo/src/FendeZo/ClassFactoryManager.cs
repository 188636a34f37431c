/*
 * Builds the objects and collections of one root's tree, one item type paired with one collection
 * type. Each item method takes a Guid and looks it up in the root's cache. On a miss it creates
 * the object, either through one of three family factories (ALEA, Project, SSO) or with the type's
 * own constructor, then gives it the root and the ID and adds it to the cache. Collection methods
 * skip the cache: each call builds a new collection and gives it the root and a freshly generated
 * Guid. Items take a DataCollectionBase parent and collections take a DataObjectBase parent, so
 * the tree alternates between collections and the objects they hold.
 */
using System;
using System.Runtime.InteropServices;

namespace FendeZo
{
    /// <summary>
    /// Creates the objects and collections of the COM tree for one root through the class
    /// factories of the object families; objects are taken from the root's cache when present.
    /// </summary>
    [ComVisible(false)]
    internal sealed class ClassFactoryManager
    {
        /// <summary>
        /// The root handed to every created node through SetRoot, and whose Cache the item methods
        /// both read and fill. It is set once in the constructor and cannot change afterwards.
        /// </summary>
        private readonly Root m_Root;
        /// <summary>
        /// The ALEA family factory. Only CreateAlea and CreateAleas use it.
        /// </summary>
        private readonly ClassFactoryALEA m_ClassFactoryALEA = new ClassFactoryALEA();
        /// <summary>
        /// The Project family factory. It serves the AleaRole and ProjectRole groups,
        /// AuthorizationSettingValue, Project, Projects and the XMLType pair. Each manager owns its
        /// own instance.
        /// </summary>
        private readonly ClassFactoryProject m_ClassFactoryProject = new ClassFactoryProject();
        /// <summary>
        /// The SSO family factory. Every Sso-prefixed type in this class is built through it.
        /// </summary>
        private readonly ClassFactorySSO m_ClassFactorySSO = new ClassFactorySSO();

        /// <summary>
        /// Only stores the root. The three factories already exist from the field initializers, so
        /// every Create method can be called as soon as construction returns.
        /// </summary>
        internal ClassFactoryManager(Root root)
        {
            m_Root = root;
        }

        /// <summary>
        /// This is the pattern every item method follows: look up ID, and on a miss create, set
        /// root, set ID, then cache. For example, the first call with ID X misses and caches a new
        /// Alea. A second call with X, while that entry is still present, returns the same
        /// instance, and its Parent and ReadOnly arguments go unused.
        /// </summary>
        internal Alea CreateAlea(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            // The as cast turns a missing entry into null. It does the same for an entry of
            // another type stored under this ID, so both cases lead to creating a new object.
            Alea obj = m_Root.Cache.GetObject(ID) as Alea;
            if (obj == null)
            {
                // The ALEA factory receives Parent and ReadOnly, but not the ID. The ID is
                // assigned afterwards.
                obj = m_ClassFactoryALEA.CreateAlea(Parent, ReadOnly);
                // A factory may return null. In that case nothing is cached and null goes back to
                // the caller, so the next call with the same ID goes through the factory again.
                if (obj != null)
                {
                    // The root and the ID are set before AddObject, which is handed only the
                    // object and no separate key.
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            // On a cache hit this is the existing instance. This call has not changed it in any
            // way.
            return obj;
        }
        /// <summary>
        /// Built with its own constructor rather than a family factory. Apart from that, the cache
        /// flow is the same as in CreateAlea.
        /// </summary>
        internal AleaRegisterredRolePermission CreateAleaRegisterredRolePermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as AleaRegisterredRolePermission;
            if (obj == null)
            {
                obj = new AleaRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// This is the pattern every collection method follows: no cache lookup, one new collection
        /// per call. For example, two calls for the same parent return two distinct collections
        /// with two different Guid values.
        /// </summary>
        internal AleaRegisterredRolePermissions CreateAleaRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            AleaRegisterredRolePermissions coll = new AleaRegisterredRolePermissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                // The collection's ID is generated here rather than supplied by the caller. It is
                // also never registered in the root's cache by this method.
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// AleaRole comes from the Project factory, not the ALEA factory, even though its name
        /// starts with Alea.
        /// </summary>
        internal AleaRole CreateAleaRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRole obj = m_Root.Cache.GetObject(ID) as AleaRole;
            if (obj == null)
            {
                // Parent and ReadOnly reach the factory only on a cache miss.
                obj = m_ClassFactoryProject.CreateAleaRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Built by the Project factory. A cached AleaRoleAuthorizationObject under ID is returned
        /// without any changes.
        /// </summary>
        internal AleaRoleAuthorizationObject CreateAleaRoleAuthorizationObject(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as AleaRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_ClassFactoryProject.CreateAleaRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Collection counterpart of CreateAleaRoleAuthorizationObject, also from the Project
        /// factory. When the factory returns null, neither SetRoot nor Identification runs and null
        /// is returned.
        /// </summary>
        internal AleaRoleAuthorizationObjects CreateAleaRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            AleaRoleAuthorizationObjects coll = m_ClassFactoryProject.CreateAleaRoleAuthorizationObjects(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Item from the Project factory. Parent is used only when the cache holds no
        /// AleaRolePermission under ID.
        /// </summary>
        internal AleaRolePermission CreateAleaRolePermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRolePermission obj = m_Root.Cache.GetObject(ID) as AleaRolePermission;
            if (obj == null)
            {
                obj = m_ClassFactoryProject.CreateAleaRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Returns a new AleaRolePermissions from the Project factory on every call, each with its
        /// own generated ID.
        /// </summary>
        internal AleaRolePermissions CreateAleaRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            AleaRolePermissions coll = m_ClassFactoryProject.CreateAleaRolePermissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Collection for AleaRole items, built by the Project factory. No earlier instance is ever
        /// returned by this method.
        /// </summary>
        internal AleaRoles CreateAleaRoles(DataObjectBase Parent, bool ReadOnly)
        {
            AleaRoles coll = m_ClassFactoryProject.CreateAleaRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// The only collection built by the ALEA factory. Each call produces a new instance with a
        /// new Guid.
        /// </summary>
        internal Aleas CreateAleas(DataObjectBase Parent, bool ReadOnly)
        {
            Aleas coll = m_ClassFactoryALEA.CreateAleas(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// On a cache miss this is constructed directly from Parent and ReadOnly, then given the
        /// root and the ID and cached.
        /// </summary>
        internal AuthorizationObject CreateAuthorizationObject(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AuthorizationObject obj = m_Root.Cache.GetObject(ID) as AuthorizationObject;
            if (obj == null)
            {
                obj = new AuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Direct constructor. The ID used for the lookup is the same one assigned to the new
        /// object before it is cached.
        /// </summary>
        internal AuthorizationObjectRepositoryRole CreateAuthorizationObjectRepositoryRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AuthorizationObjectRepositoryRole obj = m_Root.Cache.GetObject(ID) as AuthorizationObjectRepositoryRole;
            if (obj == null)
            {
                obj = new AuthorizationObjectRepositoryRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Built with its own constructor. Like every collection here, it gets a new Guid on each
        /// call.
        /// </summary>
        internal AuthorizationObjectRepositoryRoles CreateAuthorizationObjectRepositoryRoles(DataObjectBase Parent, bool ReadOnly)
        {
            AuthorizationObjectRepositoryRoles coll = new AuthorizationObjectRepositoryRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Direct constructor with the usual lookup-or-create flow. An object of another type
        /// cached under ID is not returned.
        /// </summary>
        internal AuthorizationObjectType CreateAuthorizationObjectType(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AuthorizationObjectType obj = m_Root.Cache.GetObject(ID) as AuthorizationObjectType;
            if (obj == null)
            {
                obj = new AuthorizationObjectType(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Directly constructed collection for AuthorizationObjectType items. It is not placed in
        /// the cache.
        /// </summary>
        internal AuthorizationObjectTypes CreateAuthorizationObjectTypes(DataObjectBase Parent, bool ReadOnly)
        {
            AuthorizationObjectTypes coll = new AuthorizationObjectTypes(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Directly constructed. Its parent is a DataObjectBase, which matches the
        /// object-to-collection nesting.
        /// </summary>
        internal AuthorizationObjects CreateAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            AuthorizationObjects coll = new AuthorizationObjects(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Built by the Project factory. This type has no matching collection method in this class.
        /// </summary>
        internal AuthorizationSettingValue CreateAuthorizationSettingValue(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AuthorizationSettingValue obj = m_Root.Cache.GetObject(ID) as AuthorizationSettingValue;
            if (obj == null)
            {
                obj = m_ClassFactoryProject.CreateAuthorizationSettingValue(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Permission is built with its constructor. A cache hit skips SetRoot, so the returned
        /// object keeps the root it was given when it was first created.
        /// </summary>
        internal Permission CreatePermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Permission obj = m_Root.Cache.GetObject(ID) as Permission;
            if (obj == null)
            {
                obj = new Permission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Direct constructor, following the same sequence: cache check, create, SetRoot,
        /// Identification, AddObject.
        /// </summary>
        internal PermissionType CreatePermissionType(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            PermissionType obj = m_Root.Cache.GetObject(ID) as PermissionType;
            if (obj == null)
            {
                obj = new PermissionType(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Directly constructed collection. Its generated ID is separate from the ID of any
        /// PermissionType it holds.
        /// </summary>
        internal PermissionTypes CreatePermissionTypes(DataObjectBase Parent, bool ReadOnly)
        {
            PermissionTypes coll = new PermissionTypes(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Directly constructed collection of Permission items, with a new identity on each call.
        /// </summary>
        internal Permissions CreatePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            Permissions coll = new Permissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Project item from the Project factory. Example: CreateProject(X, p1, false) caches a new
        /// Project. While that entry exists, CreateProject(X, p2, true) returns the same object,
        /// and p2 and true are passed nowhere.
        /// </summary>
        internal Project CreateProject(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Project obj = m_Root.Cache.GetObject(ID) as Project;
            if (obj == null)
            {
                obj = m_ClassFactoryProject.CreateProject(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Direct constructor. The cache is shared across all item types, so the as cast keeps a
        /// differently typed entry under ID from being returned.
        /// </summary>
        internal ProjectRegisterredRolePermission CreateProjectRegisterredRolePermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as ProjectRegisterredRolePermission;
            if (obj == null)
            {
                obj = new ProjectRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Directly constructed collection. It is not cached, so holding the reference is up to the
        /// caller.
        /// </summary>
        internal ProjectRegisterredRolePermissions CreateProjectRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRegisterredRolePermissions coll = new ProjectRegisterredRolePermissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// ProjectRole from the Project factory. The cache is consulted first, and the factory is
        /// called only on a miss.
        /// </summary>
        internal ProjectRole CreateProjectRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRole obj = m_Root.Cache.GetObject(ID) as ProjectRole;
            if (obj == null)
            {
                obj = m_ClassFactoryProject.CreateProjectRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Built by the Project factory. On a miss the new object is registered under ID before it
        /// is returned.
        /// </summary>
        internal ProjectRoleAuthorizationObject CreateProjectRoleAuthorizationObject(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as ProjectRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_ClassFactoryProject.CreateProjectRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Collection from the Project factory. A null result skips both SetRoot and
        /// Identification.
        /// </summary>
        internal ProjectRoleAuthorizationObjects CreateProjectRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRoleAuthorizationObjects coll = m_ClassFactoryProject.CreateProjectRoleAuthorizationObjects(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Project factory item. The root and the ID are applied only to newly created instances.
        /// </summary>
        internal ProjectRolePermission CreateProjectRolePermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRolePermission obj = m_Root.Cache.GetObject(ID) as ProjectRolePermission;
            if (obj == null)
            {
                obj = m_ClassFactoryProject.CreateProjectRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Collection from the Project factory, given a fresh Guid.
        /// </summary>
        internal ProjectRolePermissions CreateProjectRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRolePermissions coll = m_ClassFactoryProject.CreateProjectRolePermissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Holds ProjectRole items. It is made by the Project factory and a new one is returned on
        /// each call.
        /// </summary>
        internal ProjectRoles CreateProjectRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRoles coll = m_ClassFactoryProject.CreateProjectRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Top-level project collection from the Project factory. It is not cached, so repeated
        /// calls give separate collections.
        /// </summary>
        internal Projects CreateProjects(DataObjectBase Parent, bool ReadOnly)
        {
            Projects coll = m_ClassFactoryProject.CreateProjects(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Direct constructor. A miss creates, identifies and caches the object. A hit returns the
        /// cached object untouched.
        /// </summary>
        internal RegisterredApplication CreateRegisterredApplication(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            RegisterredApplication obj = m_Root.Cache.GetObject(ID) as RegisterredApplication;
            if (obj == null)
            {
                obj = new RegisterredApplication(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Directly constructed collection with a new generated ID.
        /// </summary>
        internal RegisterredApplications CreateRegisterredApplications(DataObjectBase Parent, bool ReadOnly)
        {
            RegisterredApplications coll = new RegisterredApplications(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Built with its constructor, following the same cache-first flow as the other direct
        /// items.
        /// </summary>
        internal RegisterredRolePermission CreateRegisterredRolePermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            RegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as RegisterredRolePermission;
            if (obj == null)
            {
                obj = new RegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Directly constructed collection of RegisterredRolePermission items.
        /// </summary>
        internal RegisterredRolePermissions CreateRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            RegisterredRolePermissions coll = new RegisterredRolePermissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Direct constructor. Parent must be a DataCollectionBase, since items always hang under a
        /// collection.
        /// </summary>
        internal RepositoryRole CreateRepositoryRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            RepositoryRole obj = m_Root.Cache.GetObject(ID) as RepositoryRole;
            if (obj == null)
            {
                obj = new RepositoryRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Direct constructor. ID is both the cache key that is looked up and the identity given to
        /// a new object.
        /// </summary>
        internal RepositoryRolePermission CreateRepositoryRolePermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            RepositoryRolePermission obj = m_Root.Cache.GetObject(ID) as RepositoryRolePermission;
            if (obj == null)
            {
                obj = new RepositoryRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Directly constructed collection, never looked up in the cache.
        /// </summary>
        internal RepositoryRolePermissions CreateRepositoryRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            RepositoryRolePermissions coll = new RepositoryRolePermissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Directly constructed collection of RepositoryRole items. The parent passed in is a
        /// DataObjectBase.
        /// </summary>
        internal RepositoryRoles CreateRepositoryRoles(DataObjectBase Parent, bool ReadOnly)
        {
            RepositoryRoles coll = new RepositoryRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// This is the first of the SSO family. Every Sso item below is made by the SSO factory
        /// after a cache miss.
        /// </summary>
        internal SsoCustomGroup CreateSsoCustomGroup(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomGroup obj = m_Root.Cache.GetObject(ID) as SsoCustomGroup;
            if (obj == null)
            {
                // The SSO factory receives Parent and ReadOnly. The ID is applied afterwards
                // through Identification.
                obj = m_ClassFactorySSO.CreateSsoCustomGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO factory item. A cached SsoCustomGroupManualGroup under ID is returned as it is.
        /// </summary>
        internal SsoCustomGroupManualGroup CreateSsoCustomGroupManualGroup(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomGroupManualGroup obj = m_Root.Cache.GetObject(ID) as SsoCustomGroupManualGroup;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoCustomGroupManualGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Collection from the SSO factory, given a new Guid and the root.
        /// </summary>
        internal SsoCustomGroupManualGroups CreateSsoCustomGroupManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomGroupManualGroups coll = m_ClassFactorySSO.CreateSsoCustomGroupManualGroups(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. A null from the factory is returned without being cached.
        /// </summary>
        internal SsoCustomGroupPropertyValue CreateSsoCustomGroupPropertyValue(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomGroupPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoCustomGroupPropertyValue;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoCustomGroupPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Collection of custom group property values, new on each call.
        /// </summary>
        internal SsoCustomGroupPropertyValues CreateSsoCustomGroupPropertyValues(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomGroupPropertyValues coll = m_ClassFactorySSO.CreateSsoCustomGroupPropertyValues(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item following the cache-first pattern.
        /// </summary>
        internal SsoCustomGroupRole CreateSsoCustomGroupRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomGroupRole obj = m_Root.Cache.GetObject(ID) as SsoCustomGroupRole;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoCustomGroupRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection. Its identity is generated here, not passed in.
        /// </summary>
        internal SsoCustomGroupRoles CreateSsoCustomGroupRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomGroupRoles coll = m_ClassFactorySSO.CreateSsoCustomGroupRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Collection of SsoCustomGroup items from the SSO factory.
        /// </summary>
        internal SsoCustomGroups CreateSsoCustomGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomGroups coll = m_ClassFactorySSO.CreateSsoCustomGroups(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. The root and the ID are set only when the object is newly built.
        /// </summary>
        internal SsoCustomUser CreateSsoCustomUser(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomUser obj = m_Root.Cache.GetObject(ID) as SsoCustomUser;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoCustomUser(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO factory item. An entry of a different type under ID counts as a miss.
        /// </summary>
        internal SsoCustomUserManualGroup CreateSsoCustomUserManualGroup(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomUserManualGroup obj = m_Root.Cache.GetObject(ID) as SsoCustomUserManualGroup;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoCustomUserManualGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection, new on each call.
        /// </summary>
        internal SsoCustomUserManualGroups CreateSsoCustomUserManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomUserManualGroups coll = m_ClassFactorySSO.CreateSsoCustomUserManualGroups(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. Once cached, later calls with this ID return it until the cache no
        /// longer yields it.
        /// </summary>
        internal SsoCustomUserPropertyValue CreateSsoCustomUserPropertyValue(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomUserPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoCustomUserPropertyValue;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoCustomUserPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection of custom user property values.
        /// </summary>
        internal SsoCustomUserPropertyValues CreateSsoCustomUserPropertyValues(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomUserPropertyValues coll = m_ClassFactorySSO.CreateSsoCustomUserPropertyValues(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item using the usual lookup-or-create sequence.
        /// </summary>
        internal SsoCustomUserRole CreateSsoCustomUserRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomUserRole obj = m_Root.Cache.GetObject(ID) as SsoCustomUserRole;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoCustomUserRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection with a freshly generated ID.
        /// </summary>
        internal SsoCustomUserRoles CreateSsoCustomUserRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomUserRoles coll = m_ClassFactorySSO.CreateSsoCustomUserRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Collection of SsoCustomUser items. It is not cached.
        /// </summary>
        internal SsoCustomUsers CreateSsoCustomUsers(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomUsers coll = m_ClassFactorySSO.CreateSsoCustomUsers(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. Parent is ignored on a cache hit.
        /// </summary>
        internal SsoGlobalPropertyValue CreateSsoGlobalPropertyValue(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoGlobalPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoGlobalPropertyValue;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoGlobalPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection of global property values, new on each call.
        /// </summary>
        internal SsoGlobalPropertyValues CreateSsoGlobalPropertyValues(DataObjectBase Parent, bool ReadOnly)
        {
            SsoGlobalPropertyValues coll = m_ClassFactorySSO.CreateSsoGlobalPropertyValues(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. New objects are cached under their ID.
        /// </summary>
        internal SsoManualGroup CreateSsoManualGroup(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualGroup obj = m_Root.Cache.GetObject(ID) as SsoManualGroup;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoManualGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO factory item, following the same pattern as SsoCustomGroupPropertyValue.
        /// </summary>
        internal SsoManualGroupPropertyValue CreateSsoManualGroupPropertyValue(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualGroupPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoManualGroupPropertyValue;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoManualGroupPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection, with root and ID set only when the factory returns an instance.
        /// </summary>
        internal SsoManualGroupPropertyValues CreateSsoManualGroupPropertyValues(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualGroupPropertyValues coll = m_ClassFactorySSO.CreateSsoManualGroupPropertyValues(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item with a cache-first lookup.
        /// </summary>
        internal SsoManualGroupRole CreateSsoManualGroupRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualGroupRole obj = m_Root.Cache.GetObject(ID) as SsoManualGroupRole;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoManualGroupRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection of manual group roles.
        /// </summary>
        internal SsoManualGroupRoles CreateSsoManualGroupRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualGroupRoles coll = m_ClassFactorySSO.CreateSsoManualGroupRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Collection of SsoManualGroup items from the SSO factory.
        /// </summary>
        internal SsoManualGroups CreateSsoManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualGroups coll = m_ClassFactorySSO.CreateSsoManualGroups(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. A hit returns the cached object, and a miss builds and caches a new
        /// one.
        /// </summary>
        internal SsoManualUser CreateSsoManualUser(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualUser obj = m_Root.Cache.GetObject(ID) as SsoManualUser;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoManualUser(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO factory item. ReadOnly is applied only through the factory on a miss.
        /// </summary>
        internal SsoManualUserManualGroup CreateSsoManualUserManualGroup(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualUserManualGroup obj = m_Root.Cache.GetObject(ID) as SsoManualUserManualGroup;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoManualUserManualGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection, new on each call.
        /// </summary>
        internal SsoManualUserManualGroups CreateSsoManualUserManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualUserManualGroups coll = m_ClassFactorySSO.CreateSsoManualUserManualGroups(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item following the same flow as the other property values.
        /// </summary>
        internal SsoManualUserPropertyValue CreateSsoManualUserPropertyValue(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualUserPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoManualUserPropertyValue;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoManualUserPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection with a generated identity.
        /// </summary>
        internal SsoManualUserPropertyValues CreateSsoManualUserPropertyValues(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualUserPropertyValues coll = m_ClassFactorySSO.CreateSsoManualUserPropertyValues(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item, cached under ID after creation.
        /// </summary>
        internal SsoManualUserRole CreateSsoManualUserRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualUserRole obj = m_Root.Cache.GetObject(ID) as SsoManualUserRole;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoManualUserRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection of manual user roles.
        /// </summary>
        internal SsoManualUserRoles CreateSsoManualUserRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualUserRoles coll = m_ClassFactorySSO.CreateSsoManualUserRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Collection of SsoManualUser items. Each call creates a new one.
        /// </summary>
        internal SsoManualUsers CreateSsoManualUsers(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualUsers coll = m_ClassFactorySSO.CreateSsoManualUsers(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. The ID is looked up first, so no second instance is made while one is
        /// cached.
        /// </summary>
        internal SsoPermission CreateSsoPermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoPermission obj = m_Root.Cache.GetObject(ID) as SsoPermission;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection of permissions, not cached.
        /// </summary>
        internal SsoPermissions CreateSsoPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            SsoPermissions coll = m_ClassFactorySSO.CreateSsoPermissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item, built only on a cache miss.
        /// </summary>
        internal SsoPropertyDataType CreateSsoPropertyDataType(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoPropertyDataType obj = m_Root.Cache.GetObject(ID) as SsoPropertyDataType;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoPropertyDataType(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection with a new Guid on each call.
        /// </summary>
        internal SsoPropertyDataTypes CreateSsoPropertyDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            SsoPropertyDataTypes coll = m_ClassFactorySSO.CreateSsoPropertyDataTypes(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. New instances get the root before they are cached.
        /// </summary>
        internal SsoPropertyDefinition CreateSsoPropertyDefinition(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoPropertyDefinition obj = m_Root.Cache.GetObject(ID) as SsoPropertyDefinition;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoPropertyDefinition(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO factory item for a definition set, using the same cache-first flow.
        /// </summary>
        internal SsoPropertyDefinitionSet CreateSsoPropertyDefinitionSet(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoPropertyDefinitionSet obj = m_Root.Cache.GetObject(ID) as SsoPropertyDefinitionSet;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoPropertyDefinitionSet(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection of definition sets.
        /// </summary>
        internal SsoPropertyDefinitionSets CreateSsoPropertyDefinitionSets(DataObjectBase Parent, bool ReadOnly)
        {
            SsoPropertyDefinitionSets coll = m_ClassFactorySSO.CreateSsoPropertyDefinitionSets(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO collection of property definitions.
        /// </summary>
        internal SsoPropertyDefinitions CreateSsoPropertyDefinitions(DataObjectBase Parent, bool ReadOnly)
        {
            SsoPropertyDefinitions coll = m_ClassFactorySSO.CreateSsoPropertyDefinitions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. A cached provider under ID is returned unchanged.
        /// </summary>
        internal SsoProvider CreateSsoProvider(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoProvider obj = m_Root.Cache.GetObject(ID) as SsoProvider;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoProvider(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection of providers, new on each call.
        /// </summary>
        internal SsoProviders CreateSsoProviders(DataObjectBase Parent, bool ReadOnly)
        {
            SsoProviders coll = m_ClassFactorySSO.CreateSsoProviders(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// SSO factory item. The root, then the ID, are set before caching.
        /// </summary>
        internal SsoRole CreateSsoRole(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoRole obj = m_Root.Cache.GetObject(ID) as SsoRole;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoRole(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO factory item, cached under its ID when newly made.
        /// </summary>
        internal SsoRolePermission CreateSsoRolePermission(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoRolePermission obj = m_Root.Cache.GetObject(ID) as SsoRolePermission;
            if (obj == null)
            {
                obj = m_ClassFactorySSO.CreateSsoRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// SSO collection of role permissions.
        /// </summary>
        internal SsoRolePermissions CreateSsoRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            SsoRolePermissions coll = m_ClassFactorySSO.CreateSsoRolePermissions(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// Collection of SsoRole items from the SSO factory, created fresh each time.
        /// </summary>
        internal SsoRoles CreateSsoRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoRoles coll = m_ClassFactorySSO.CreateSsoRoles(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
        /// <summary>
        /// XMLType is built by the Project factory rather than the SSO factory, with the usual
        /// cache check first.
        /// </summary>
        internal XMLType CreateXMLType(Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            XMLType obj = m_Root.Cache.GetObject(ID) as XMLType;
            if (obj == null)
            {
                obj = m_ClassFactoryProject.CreateXMLType(Parent, ReadOnly);
                if (obj != null)
                {
                    obj.SetRoot(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        /// <summary>
        /// Collection from the Project factory. Like every collection method, it returns a new
        /// instance with a new Guid.
        /// </summary>
        internal XMLTypes CreateXMLTypes(DataObjectBase Parent, bool ReadOnly)
        {
            XMLTypes coll = m_ClassFactoryProject.CreateXMLTypes(Parent, ReadOnly);
            if (coll != null)
            {
                coll.SetRoot(m_Root);
                coll.Identification(Guid.NewGuid());
            }
            return coll;
        }
    }
}
